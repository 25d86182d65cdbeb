Imports System.Windows.Forms
Imports velvatix.UI

''' <summary>
''' A part sends its header buttons' commands to its host.
''' </summary>
<Collection("Database")>
Public Class UIPartTests

    <Fact>
    Public Sub HeaderButtonsRouteTheirCommandsAndExitCloses()
        Dim host As New RecordingHost
        Dim part As New UIPart
        part.WireUpTo(host)
        ' Each header button sends its own command, and the commands arrive in click order.
        For Each button In {part.btnFirst, part.btnPrevious, part.btnNext, part.btnLast, part.btnQuery, part.btnNavPosition}
            button.PerformClick()
        Next
        Assert.Equal({"First", "Previous", "Next", "Last", "Query", "NavPosition"}, host.Commands)
        ' Close reports the part to the host's PartClose and disposes the part as well.
        part.btnClose.PerformClick()
        Assert.Same(part, host.Closed.Single)
        Assert.True(part.IsDisposed)
    End Sub

    <Fact>
    Public Sub ThePinButtonAsksTheHostToFloatThePartOnce()
        Dim host As New RecordingHost
        Dim part As New UIPart
        part.WireUpTo(host)
        ' The pin button sets Floating; setting it to True again is expected to send no second
        ' command, so only one ChangePartHosting arrives, with the part as its BO.
        part.Part.ButtonSpecs.Single(Function(b) b.UniqueName = "btnChoosePart").PerformClick()
        Assert.True(part.Floating)
        part.Floating = True
        Assert.Equal("ChangePartHosting", host.Commands.Single)
        Assert.Same(part, host.Args.Single.BO)
    End Sub

    <Fact>
    Public Sub CommandArgsHeldAsAnObjectReachTheHost()
        Dim host As New RecordingHost
        Dim part As New UIPart
        part.WireUpTo(host)
        ' The args are typed as Object, yet the host must get the same instance, with its shortcut
        ' used as the command.
        Dim args As Object = New velvatix.Helper.velvatixCmdArgs("DOL", "1")
        part.SendCmd(args)
        Assert.Equal("DOL", host.Commands.Single)
        Assert.Same(args, host.Args.Single)
    End Sub

    <Fact>
    Public Sub ACommandTheUserMayNotRunIsRefusedWithAMessage()
        Assert.True(LoginAs("USR", "velvatix"))
        Dim host As New RecordingHost
        ' With a security key the user has no right on, Next is refused and the host gets only the
        ' message that names the command and the key.
        Dim part As New UIPart With {.SecurityKey = "velvatix.UsrMan.OD"}
        part.WireUpTo(host)
        part.LaunchPartCommand("Next")
        Assert.Empty(host.Commands)
        Assert.Equal("Can not perform 'Next' on type velvatix.UsrMan.OD", host.Messages.Single)
        ' Under a key the user's rights allow, the same command goes through to the host.
        part.SecurityKey = "velvatix.BO.WF.WFI"
        part.LaunchPartCommand("Next")
        Assert.Equal("Next", host.Commands.Single)
        velvatix.UsrMan.velvatixPrincipal.Logout()
    End Sub

End Class
