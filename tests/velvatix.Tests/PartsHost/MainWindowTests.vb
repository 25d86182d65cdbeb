Imports System.Windows.Forms
Imports velvatix.PartsHost
Imports velvatix.UI
Imports velvatix.UsrMan

''' <summary>
''' The parts host opens, reuses and closes the parts of its menu that the user may use, and shows
''' their messages.
''' </summary>
<Collection("Database")>
Public Class MainWindowTests
    Implements IDisposable

    ''' <summary>
    ''' PART names UIPart itself, which LaunchCmd docks; About names infoDialog, a Form that is
    ''' shown modally.
    ''' </summary>
    Private Const Menu As String = "<menu description='velvatix'><group description='Parts'>" &
        "<item description='A part' cmd='PART' tag='velvatix.UI.UIPart'/>" &
        "<item description='About' cmd='About' tag='velvatix.UI.infoDialog'/></group></menu>"

    Public Sub New()
        ' Each test starts logged in as USR and Dispose logs out, so no login is carried from one
        ' test to the next.
        Assert.True(LoginAs("USR", "velvatix"))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        velvatixPrincipal.Logout()
    End Sub

    <Fact>
    Public Sub APartOpensFromItsShortcutOnceAndClosesOnExit()
        Using host As New MainWindow(Menu)
            host.Show()
            host.LaunchCmd("PART", Nothing)
            ' The second launch finds the equal open part and only shows it, so Single finds
            ' exactly one.
            host.LaunchCmd("PART", Nothing)
            Dim part As UIPart = host.OpenParts.Single
            Assert.Same(host.Parts.TabPages(0), part.Parent)
            ' FindPart returns the already open instance, not a new one.
            Assert.Same(part, host.FindPart("PART", Nothing))
            ' The part's close button must leave no open part and no tab.
            part.btnClose.PerformClick()
            Assert.Empty(host.OpenParts)
            Assert.Equal(0, host.Parts.TabPages.Count)
        End Using
    End Sub

    <Fact>
    Public Sub APartFloatsInAWindowOfItsOwnAndDocksBack()
        Using host As New MainWindow(Menu)
            host.Show()
            ' _window = 1 makes LaunchCmd float the part, and the ID given in the arguments stays
            ' as its calling argument.
            host.LaunchCmd("PART", New velvatix.Helper.velvatixCmdArgs("PART", "id") With {._window = 1})
            Dim part As UIPart = host.OpenParts.Single
            Assert.NotSame(host, part.FindForm)
            Assert.Equal("id", part._callingArg.ID)
            Assert.True(part.Floating)
            ' Setting Floating moves the part between a tab and its own window while the host
            ' keeps listing the same single part.
            part.Floating = False
            Assert.Same(host.Parts.TabPages(0), part.Parent)
            part.Floating = True
            Assert.Equal(0, host.Parts.TabPages.Count)
            Assert.Same(part, host.OpenParts.Single)
            Assert.NotSame(host, part.FindForm)
        End Using
    End Sub

    <Fact>
    Public Sub MessagesOfAPartAndUnknownCommandsAreShown()
        Using host As New MainWindow(Menu)
            host.Show()
            host.LaunchCmd("PART", Nothing)
            Dim shown As String = Nothing
            ' The message box is modal, so the callback reads the status text, which DisplayMsg
            ' set before showing, then closes the box so SendMsg can return.
            WhenShown(Of Form)(Sub(box)
                                   shown = host.Status.Text
                                   box.Close()
                               End Sub)
            host.OpenParts.Single.SendMsg("Saved {0}", "DOC1")
            Assert.Equal("Saved DOC1", shown)
            WhenShown(Of Form)(Sub(box) box.Close())
            host.LaunchCmd("NOPE", Nothing)
            ' An unknown shortcut has no menu node, so CreateOf gives Nothing and the formatted
            ' message lands in the status bar.
            Assert.Equal("The command 'NOPE' is not available", host.Status.Text)
        End Using
    End Sub

    <Theory>
    <InlineData("DOL", "Document Links", True)>
    <InlineData("RED", "Real-Estate Definition", True)>
    <InlineData("WFIQ", "Work items", True)>
    <InlineData("EMP", "Employee", True)>
    <InlineData("DI", "Dispose Assets", False)>
    <InlineData("About", "About", False)>
    Public Sub TheMenuOpensEachScreenUnderItsTitle(ByVal cmd As String, ByVal title As String, ByVal docked As Boolean)
        ' The program's own Menu.xml is used, so each shortcut must exist there as a node.
        Using host As New MainWindow(IO.File.ReadAllText(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Menu.xml")))
            host.Show()
            host.Menu.SelectedNode = host.Menu.Nodes.Find(cmd, True).Single
            If docked Then
                ' Enter on the selected node launches it through the menu's KeyDown handler.
                Raise(host.Menu, "OnKeyDown", New KeyEventArgs(Keys.Enter))
                Assert.Equal(title, host.Parts.SelectedTab.Text)
                host.OpenParts.Single.btnClose.PerformClick()
                Assert.Equal(0, host.Parts.TabPages.Count)
            Else
                ' The other entries open modal forms; closed this way they give Cancel, which
                ' LaunchCmd writes after the caption.
                WhenShown(Of Form)(Sub(dialog) dialog.Close())
                Raise(host.Menu, "OnKeyDown", New KeyEventArgs(Keys.Enter))
                Assert.Equal(title & ": Cancel", host.Status.Text)
            End If
        End Using
    End Sub

    <Fact>
    Public Sub TheLoginDialogStaysOpenOnAWrongPasswordAndClosesWithOKOnTheRightOne()
        ' Logs out first so the dialog's login starts with no user.
        velvatixPrincipal.Logout()
        Dim message As String = Nothing, password As String = Nothing, stayed As Boolean
        Using login As New LoginDialog
            WhenShown(Of LoginDialog)(Sub(d)
                                          d.UserText.Text = "USR"
                                          d.PasswordText.Text = "wrong"
                                          ' The wrong password leaves the dialog visible, shows
                                          ' the refusal and clears the password box; the right one
                                          ' then closes it with OK.
                                          d.AcceptButton.PerformClick()
                                          stayed = d.Visible
                                          message = d.MessageLabel.Text
                                          password = d.PasswordText.Text
                                          d.PasswordText.Text = "velvatix"
                                          d.AcceptButton.PerformClick()
                                      End Sub)
            Assert.Equal(DialogResult.OK, login.ShowDialog())
        End Using
        Assert.True(stayed)
        Assert.Equal("Wrong user or password", message)
        Assert.Equal(String.Empty, password)
    End Sub

    <Fact>
    Public Sub APartTheUserMayNotUseIsRefused()
        ' NR is a new group whose rights are all N, so the Work items part refuses its user and is
        ' disposed without a tab.
        Assert.True(LoginInNewGroup("NR"))
        Using host As New MainWindow(IO.File.ReadAllText(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Menu.xml")))
            host.Show()
            WhenShown(Of Form)(Sub(box) box.Close())
            host.LaunchCmd("WFIQ", Nothing)
            Assert.Equal("You may not use Work items", host.Status.Text)
            Assert.Equal(0, host.Parts.TabPages.Count)
        End Using
    End Sub

End Class
