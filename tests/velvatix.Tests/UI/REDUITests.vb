Imports System.Windows.Forms
Imports ComponentFactory.Krypton.Toolkit
Imports velvatix.BO.RE
Imports velvatix.UI
Imports velvatix.UI.RE

''' <summary>
''' The Real-Estate Definition screen on UIGenPart: Amend creates the one record on its first OK and
''' changes it later; Escape drops an edit; navigation is refused while amending.
''' </summary>
<Collection("Database")>
Public Class REDUITests

    ''' <summary>
    ''' Writes the text through the box's Text binding at once, as the OK button then expects to
    ''' find it in the record.
    ''' </summary>
    Private Shared Sub Type(ByVal box As KryptonTextBox, ByVal text As String)
        box.Text = text
        box.DataBindings("Text").WriteValue()
    End Sub

    ''' <summary>
    ''' Amend is clicked on the action bar, as the user does; until it is, the fields stay
    ''' read-only.
    ''' </summary>
    Private Shared Sub Amend(ByVal screen As REDUI)
        screen.ActionBar1.Items("btnAmend").PerformClick()
    End Sub

    <Fact>
    Public Sub AmendCreatesTheRecordThenChangesItAndEscapeDropsAnEdit()
        Assert.True(LoginAs("USR", "velvatix"))
        ' The screen sits in a shown form so that its handles and data bindings exist.
        Using window As New Form, screen As New REDUI
            window.Controls.Add(screen)
            window.Show()
            ' There is no record before the first OK, so this first Amend and OK create it.
            Assert.False(RED.Exists)
            Assert.True(screen.ProformaSeqKryptonTextBox.ReadOnly)
            Amend(screen)
            Assert.False(screen.ProformaSeqKryptonTextBox.ReadOnly)
            Type(screen.ProformaSeqKryptonTextBox, "PROF-{0:0000}")
            screen.ShowEventsKryptonCheckBox.Checked = True
            ' The check box's CheckState binding is written directly, in the same way Type writes
            ' the text boxes.
            screen.ShowEventsKryptonCheckBox.DataBindings("CheckState").WriteValue()
            ' After OK the record exists with the values typed, and the fields go back to
            ' read-only.
            screen.btnOK.PerformClick()
            Assert.True(RED.Exists)
            Assert.True(RED.GetRED.ShowEvents)
            Assert.True(screen.ProformaSeqKryptonTextBox.ReadOnly)

            ' A second Amend changes only the invoice prefix. The proforma sequence set earlier
            ' must survive, which shows OK updates the single record and does not replace it.
            Amend(screen)
            Type(screen.InvSerialKryptonTextBox, "INV")
            screen.btnOK.PerformClick()
            Assert.Equal("INV", RED.GetRED.InvPrefix)
            Assert.Equal("PROF-{0:0000}", RED.GetRED.ProformaSeq)

            Amend(screen)
            Type(screen.InvSerialKryptonTextBox, "XXX")
            ' Escape while amending drops the edit: the box shows the stored prefix again and
            ' nothing reaches the record.
            Raise(screen.InvSerialKryptonTextBox, "OnKeyDown", New KeyEventArgs(Keys.Escape))
            Assert.Equal("INV", screen.InvSerialKryptonTextBox.Text)
            Assert.Equal("INV", RED.GetRED.InvPrefix)
        End Using
        velvatix.UsrMan.velvatixPrincipal.Logout()
    End Sub

    <Fact>
    Public Sub NavigationKeysAreRefusedWhileAmending()
        Assert.True(LoginAs("USR", "velvatix"))
        Dim host As New RecordingHost
        Using window As New Form, screen As New REDUI
            ' The screen is wired to the recorder before it is shown, so every command it sends is
            ' captured.
            screen.WireUpTo(host)
            window.Controls.Add(screen)
            window.Show()
            ' Outside an amendment, BrowserForward sends "Next" to the host.
            Raise(screen.InvSerialKryptonTextBox, "OnKeyDown", New KeyEventArgs(Keys.BrowserForward))
            Assert.Equal("Next", host.Commands.Single)
            Amend(screen)
            ' While amending, BrowserForward and Shift+Home are both refused, so the single "Next"
            ' from before stays the only command recorded.
            Raise(screen.InvSerialKryptonTextBox, "OnKeyDown", New KeyEventArgs(Keys.BrowserForward))
            Raise(screen.InvSerialKryptonTextBox, "OnKeyDown", New KeyEventArgs(Keys.Home Or Keys.Shift))
            Assert.Equal("Next", host.Commands.Single)
        End Using
        velvatix.UsrMan.velvatixPrincipal.Logout()
    End Sub

    <Fact>
    Public Sub F1OnAControlOtherThanATextBoxAsksForHelpOnIt()
        Assert.True(LoginAs("USR", "velvatix"))
        Dim host As New RecordingHost
        Using window As New Form, screen As New REDUI
            screen.WireUpTo(host)
            window.Controls.Add(screen)
            window.Show()
            ' F1 on a text box sends no command to the host.
            Raise(screen.InvSerialKryptonTextBox, "OnKeyDown", New KeyEventArgs(Keys.F1))
            Assert.Empty(host.Commands)
            screen.ShowEventsKryptonCheckBox.Select()
            ' On the check box, F1 sends "Help" and Ctrl+F1 sends "HelpWriter". Both carry the ID
            ' "UIPart." followed by the control's name.
            Raise(screen.ShowEventsKryptonCheckBox, "OnKeyDown", New KeyEventArgs(Keys.F1))
            Raise(screen.ShowEventsKryptonCheckBox, "OnKeyDown", New KeyEventArgs(Keys.F1 Or Keys.Control))
            Assert.Equal({"Help", "HelpWriter"}, host.Commands)
            Assert.All(host.Args, Sub(a) Assert.Equal("UIPart.ShowEventsKryptonCheckBox", a.ID))
        End Using
        velvatix.UsrMan.velvatixPrincipal.Logout()
    End Sub

    <Theory>
    <InlineData("VELVATIX", SuperUserPassword, True)>
    <InlineData("USR", "velvatix", False)>
    Public Sub ALabelDoubleClickedIsTranslatedOnlyForAUserAllowedTo(ByVal user As String, ByVal password As String, ByVal allowed As Boolean)
        ' Each data row signs in as one user; only the super user is expected to be allowed to
        ' translate.
        Assert.True(LoginAs(user, password))
        Dim shown As String = Nothing
        Try
            ' The real main window is built from the Menu.xml copied beside the test binaries, so
            ' RED opens as it would from the menu.
            Using host As New velvatix.PartsHost.MainWindow(IO.File.ReadAllText(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Menu.xml")))
                host.Show()
                ' Any modal form that appears while RED launches is closed, and disposing the
                ' timer at End Using stops the watch if none appears.
                Using WhenShown(Of Form)(Sub(box) box.Close())
                    host.LaunchCmd("RED", Nothing)
                End Using
                Dim screen As REDUI = DirectCast(host.OpenParts.Single, REDUI)
                ' The label is looked up by name among the KryptonLabels directly inside the
                ' screen's WP container.
                Dim label As KryptonLabel = screen.WP.Controls.OfType(Of KryptonLabel).Single(Function(l) l.Name = "InvPrefixLabel")
                Dim caption As String = label.Text
                ' The answer records the original text that the translation dialog shows, then
                ' enters an English caption and accepts.
                Using WhenShown(Of PS.TranslationDialog)(Sub(d)
                                                             shown = d.OrgTextBox.Text
                                                             d.EnglishTextBox.Text = "Invoice prefix"
                                                             d.DialogResult = DialogResult.OK
                                                         End Sub)
                    ' A left-button double-click with a click count of 2 reaches the label's
                    ' protected OnMouseDoubleClick.
                    Raise(label, "OnMouseDoubleClick", New MouseEventArgs(MouseButtons.Left, 2, 1, 1, 0))
                End Using
                ' For a user who is not allowed, the dialog never opens, so shown keeps Nothing
                ' and the caption is left as it was.
                Assert.Equal(If(allowed, caption, Nothing), shown)
                Assert.Equal(If(allowed, "Invoice prefix", caption), label.Text)
                ' The accepted translation is kept in the user vocabulary under
                ' "UIPart.InvPrefix", and Finally removes it for the following data row.
                Assert.Equal(allowed, Helper.SatResourceProxy.UserVocabulary.ContainsKey("UIPart.InvPrefix"))
            End Using
        Finally
            Helper.SatResourceProxy.UserVocabulary.Remove("UIPart.InvPrefix")
            velvatix.UsrMan.velvatixPrincipal.Logout()
        End Try
    End Sub

    <Fact>
    Public Sub TheQueryLinkFillsTheCodeAndItsDescription()
        Dim box As New KryptonTextBox
        Dim description As New KryptonLabel
        ' The link ties the text box and the description label to the "LI" source of codes.
        Dim link As New QueryLink With {.LinkSourceCode = "LI", .LinkTextBox = box, .DescriptionLabel = description}
        WhenShown(Of LinkSelector)(Sub(d)
                                       d.List.Items.Cast(Of ListViewItem).Single(Function(i) i.Text = "SAL").Selected = True
                                       d.DialogResult = DialogResult.OK
                                   End Sub)
        ' F5 on the linked box opens the selector, and the row picked there fills both the code
        ' and its description.
        Raise(box, "OnKeyDown", New KeyEventArgs(Keys.F5))
        Assert.Equal("SAL", box.Text)
        Assert.Equal("Sales invoices", description.Text)
        ' Typing a code directly also refreshes the description.
        box.Text = "CJ"
        Assert.Equal("Cash journal", description.Text)
        ' With the box read-only, clicking the link is expected to leave the code unchanged.
        box.ReadOnly = True
        Raise(link.Link, "OnClick", EventArgs.Empty)
        Assert.Equal("CJ", box.Text)
    End Sub

End Class
