Imports System.Data
Imports System.Windows.Forms
Imports ComponentFactory.Krypton.Toolkit
Imports velvatix.Helper
Imports velvatix.UI

''' <summary>
''' Captions from the resources by the control's name less its prefix, and from the user vocabulary.
''' </summary>
Public Class LocalizationTests

    <Fact>
    Public Sub APartsLabelsTakeTheResourceTextOrTheUsersCaption()
        Dim part As New UIPart
        ' Each label's name differs, and the asserts below show which caption each one receives.
        Dim name As New KryptonLabel With {.Name = "lbNameLabel1"}
        Dim invalid As New KryptonLabel With {.Name = "lbNOTDIRTY"}
        Dim amount As New KryptonLabel With {.Name = "AmountLabel"}
        part.Part.Panel.Controls.AddRange(New Control() {name, invalid, amount})
        ' The user's caption is keyed by the part's type name and the label name without its
        ' "Label" suffix. Finally removes it because the vocabulary is shared and would otherwise
        ' reach later tests.
        SatResourceProxy.UserVocabulary("UIPart.Amount") = "Total due"
        Try
            Localization.LocalizeUIPart(part)
        Finally
            SatResourceProxy.UserVocabulary.Remove("UIPart.Amount")
        End Try
        Assert.Equal("Name", name.Text)
        Assert.Equal("Nothing has been changed.", invalid.Text)
        Assert.Equal("Total due", amount.Text)
        ' The captioned label is expected to have mnemonics off, so an ampersand in the text shows
        ' as itself and not as an access key.
        Assert.False(amount.UseMnemonic)
    End Sub

    <Fact>
    Public Sub ToolAndMenuItemsAreCaptionedByTheirNames()
        ' A strip tagged "IconOnly" is expected to set its buttons to show only their image.
        Dim strip As New ToolStrip With {.Tag = "IconOnly"}
        Dim save As New ToolStripButton With {.Name = "btnNOTDIRTY"}
        strip.Items.Add(save)
        Localization.Localize(CType(strip, Control))
        ' Tool strip buttons get a leading ampersand added to their caption; the menu items at the
        ' end of this test do not.
        Assert.Equal("&Nothing has been changed.", save.Text)
        Assert.Equal(ToolStripItemDisplayStyle.Image, save.DisplayStyle)
        Dim menu As New MenuStrip
        Dim file As New ToolStripMenuItem With {.Name = "NOTDIRTY"}
        ' An item whose accessible role is None is left out of localization and keeps its own
        ' text.
        Dim hidden As New ToolStripMenuItem With {.Name = "OD", .AccessibleRole = AccessibleRole.None, .Text = "kept"}
        menu.Items.AddRange({file, hidden})
        Localization.LocalizeMenuStrip(menu)
        Assert.Equal("Nothing has been changed.", file.Text)
        Assert.Equal("kept", hidden.Text)
    End Sub

    <Fact>
    Public Sub GridColumnsTakeTheUsersCaptionAndDebugModeShowsKeys()
        Dim fields As New DataTable
        fields.Columns.Add("txtNOTDIRTY")
        fields.Columns.Add("ANAL_A1")
        fields.Columns.Add("OD")
        Dim grid As New Janus.Windows.GridEX.GridEX With {.DataSource = fields}
        ' A caption already set on a column is expected to stay when neither the resources nor the
        ' vocabulary supply one for that key.
        grid.RootTable.Columns.Single(Function(c) c.Key = "ANAL_A1").Caption = "Area"
        ' The vocabulary key joins the name passed to Localize ("Orders") with the column key.
        SatResourceProxy.UserVocabulary("Orders.OD") = "Clerk"
        Try
            Localization.Localize(grid, "Orders")
            Assert.Equal({"Nothing has been changed.", "Area", "Clerk"}, grid.RootTable.Columns.Cast(Of Janus.Windows.GridEX.GridEXColumn).Select(Function(c) c.Caption))
            ' Debug mode is shared static state, so Finally turns it off again; while it is on, a
            ' column shows its key instead of its caption.
            Context.velvatixContext.DebugMode = True
            Localization.Localize(grid, "Orders")
            Assert.Equal("txtNOTDIRTY", grid.RootTable.Columns.First.Caption)
        Finally
            Context.velvatixContext.DebugMode = False
            SatResourceProxy.UserVocabulary.Remove("Orders.OD")
        End Try
    End Sub

End Class
