Imports System.Windows.Forms
Imports velvatix.PartsHost
Imports velvatix.UI

''' <summary>
''' The parts host opens, reuses and closes the parts of its menu and shows their messages.
''' </summary>
Public Class MainWindowTests

    Private Const Menu As String = "<menu description='velvatix'><group description='Parts'>" &
        "<item description='A part' cmd='PART' tag='velvatix.UI.UIPart'/>" &
        "<item description='About' cmd='About' tag='velvatix.UI.infoDialog'/></group></menu>"

    <Fact>
    Public Sub APartOpensFromItsShortcutOnceAndClosesOnExit()
        Using host As New MainWindow(Menu)
            host.Show()
            host.LaunchCmd("PART", Nothing)
            host.LaunchCmd("PART", Nothing)
            Dim part As UIPart = host.OpenParts.Single
            Assert.Same(host.Parts.TabPages(0), part.Parent)
            Assert.Same(part, host.FindPart("PART", Nothing))
            part.btnClose.PerformClick()
            Assert.Empty(host.OpenParts)
            Assert.Equal(0, host.Parts.TabPages.Count)
        End Using
    End Sub

    <Fact>
    Public Sub APartFloatsInAWindowOfItsOwnAndDocksBack()
        Using host As New MainWindow(Menu)
            host.Show()
            host.LaunchCmd("PART", New velvatix.Helper.velvatixCmdArgs("PART", "id") With {._window = 1})
            Dim part As UIPart = host.OpenParts.Single
            Assert.NotSame(host, part.FindForm)
            Assert.Equal("id", part._callingArg.ID)
            Assert.True(part.Floating)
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
            WhenShown(Of Form)(Sub(box)
                                   shown = host.Status.Text
                                   box.Close()
                               End Sub)
            host.OpenParts.Single.SendMsg("Saved {0}", "DOC1")
            Assert.Equal("Saved DOC1", shown)
            WhenShown(Of Form)(Sub(box) box.Close())
            host.LaunchCmd("NOPE", Nothing)
            Assert.Equal("The command 'NOPE' is not available", host.Status.Text)
        End Using
    End Sub

End Class
