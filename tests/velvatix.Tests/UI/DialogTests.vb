Imports System.Windows.Forms
Imports ComponentFactory.Krypton.Toolkit
Imports velvatix.UI

''' <summary>
''' The toolbar menu, the About box and the picker links.
''' </summary>
Public Class DialogTests

    <Fact>
    Public Sub TheToolbarMenuSwitchesTheButtonsOfItsStrip()
        ' A strip with one button and a separator; the menu's Target is the strip whose items it
        ' changes.
        Dim strip As New ToolStrip
        Dim button As New ToolStripButton("Save")
        Dim separator As New ToolStripSeparator
        strip.Items.AddRange({button, separator})
        Dim menu As New ToolBarContextMenu With {.Target = strip}
        Try
            ' Small buttons scale their images to fit.
            menu.cmSmallButton.PerformClick()
            Assert.Equal(ToolStripItemImageScaling.SizeToFit, button.ImageScaling)
            menu.cmPicAbove.PerformClick()
            Assert.Equal(TextImageRelation.ImageAboveText, button.TextImageRelation)
            ' The chosen mode and size live in shared ActionBar fields, which the Finally clears
            ' so later tests start from empty.
            Assert.Equal("cmPicAbove", ActionBar._ActionBarMode)
            menu.cmPicOnly.PerformClick()
            Assert.Equal(ToolStripItemDisplayStyle.Image, button.DisplayStyle)
            ' Picture only turns image scaling off, and text only afterwards still keeps the
            ' small-size choice.
            Assert.Equal(ToolStripItemImageScaling.None, button.ImageScaling)
            menu.cmTextOnly.PerformClick()
            Assert.Equal(ToolStripItemDisplayStyle.Text, button.DisplayStyle)
            Assert.Equal("cmSmallButton", ActionBar._ActionBarSize)
        Finally
            ActionBar._ActionBarSize = String.Empty
            ActionBar._ActionBarMode = String.Empty
        End Try
    End Sub

    <Fact>
    Public Sub TheAboutBoxShowsTheMachineAndTheSerialMessage()
        ' The box is shown so its text is filled; the serial message set beforehand appears as is.
        Using about As New infoDialog With {.SerialMsg = "Serial 42"}
            about.Show()
            Assert.Contains("Computer Name:  " & Environment.MachineName, about.txtEnviromentInfo.Text)
            Assert.Contains("Version:  ", about.txtEnviromentInfo.Text)
            ' Memory figures differ per machine, so only their pattern is matched.
            Assert.Matches("Available Memory/Total Physical Memory:  [0-9,.]+/[0-9,.]+", about.txtEnviromentInfo.Text)
            Assert.Equal("Serial 42", about.txtSerialization.Text)
        End Using
    End Sub

    <Fact>
    Public Sub TheCalendarLinkWritesThePickedDateUnlessTheBoxIsReadOnly()
        Dim box As New KryptonTextBox With {.Text = "2026-03-05"}
        Dim link As New CalendarLink With {.DateTextBox = box}
        ' F5 in the box opens the date selector; picking 9 March with OK writes the short date
        ' form of the current culture.
        WhenShown(Of DateSelector)(Sub(d)
                                       d.Controls.OfType(Of MonthCalendar).Single.SetDate(New Date(2026, 3, 9))
                                       d.DialogResult = DialogResult.OK
                                   End Sub)
        Raise(box, "OnKeyDown", New KeyEventArgs(Keys.F5))
        Assert.Equal(New Date(2026, 3, 9).ToShortDateString, box.Text)
        ' A pick cancelled through the link leaves the box unchanged.
        WhenShown(Of DateSelector)(Sub(d) d.DialogResult = DialogResult.Cancel)
        Raise(link.DateLink, "OnClick", EventArgs.Empty)
        Assert.Equal(New Date(2026, 3, 9).ToShortDateString, box.Text)
        ' Once the box is read-only, F5 does not change its text.
        box.ReadOnly = True
        box.Text = "kept"
        Raise(box, "OnKeyDown", New KeyEventArgs(Keys.F5))
        Assert.Equal("kept", box.Text)
    End Sub

    <Fact>
    Public Sub ThePeriodLinkWritesThePickedPeriodUnlessTheBoxIsReadOnly()
        Dim box As New KryptonTextBox With {.Text = "2025/011"}
        Dim link As New PeriodLink With {.PeriodTextBox = box}
        WhenShown(Of PeriodSelector)(Sub(d)
                                         ' The selector opens on the year and period read from the
                                         ' "year/period" text, here 2025 and 11; OK with period 12
                                         ' writes back "2025/012".
                                         Assert.Equal({2025D, 11D}, {d.YearUpDown.Value, d.PeriodUpDown.Value})
                                         d.PeriodUpDown.Value = 12
                                         d.DialogResult = DialogResult.OK
                                     End Sub)
        Raise(box, "OnKeyDown", New KeyEventArgs(Keys.F5))
        Assert.Equal("2025/012", box.Text)
        box.Text = "not a period"
        ' Text that is not a period opens the selector on the current year and month, and Cancel
        ' keeps the text.
        WhenShown(Of PeriodSelector)(Sub(d)
                                         Assert.Equal({CDec(Today.Year), CDec(Today.Month)}, {d.YearUpDown.Value, d.PeriodUpDown.Value})
                                         d.DialogResult = DialogResult.Cancel
                                     End Sub)
        Raise(link.Link, "OnClick", EventArgs.Empty)
        Assert.Equal("not a period", box.Text)
        box.ReadOnly = True
        Raise(box, "OnKeyDown", New KeyEventArgs(Keys.F5))
        Assert.Equal("not a period", box.Text)
    End Sub

    <Fact>
    Public Sub TheFolderLinkWritesThePickedFolderUnlessTheBoxIsReadOnly()
        ' The box starts at the temp path, and a fresh folder under it is the pick.
        Dim box As New KryptonTextBox With {.Text = IO.Path.GetTempPath}
        Dim link As New FolderLink With {.FolderTextBox = box}
        Dim picked As String = IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath, "velvatix-folder")).FullName
        ' mono's folder picker is a dialog form whose owner field holds the FolderBrowserDialog.
        WhenShown(Of Form)(Sub(d)
                               ' The picker is reached through a non-public field by reflection,
                               ' and its SelectedPath is set before OK.
                               Dim picker = CType(d.GetType.GetField("owner", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(d), FolderBrowserDialog)
                               picker.SelectedPath = picked
                               d.DialogResult = DialogResult.OK
                           End Sub)
        Raise(box, "OnKeyDown", New KeyEventArgs(Keys.F5))
        Assert.Equal(picked, box.Text)
        box.ReadOnly = True
        box.Text = "kept"
        ' With the box read-only, clicking the link leaves the text as it was.
        Raise(link.FolderKLink, "OnClick", EventArgs.Empty)
        Assert.Equal("kept", box.Text)
    End Sub

End Class
