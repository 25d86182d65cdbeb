Imports System.Reflection
Imports System.Windows.Forms

''' <summary>
''' Drives the modal dialogs that a job opens: when a form of type T shows, the action answers it;
''' disposing the timer returned stops the watch.
''' </summary>
Public Module Modal

    Public Function WhenShown(Of T As Form)(ByVal answer As Action(Of T)) As Timer
        Dim timer As New Timer With {.Interval = 50}
        AddHandler timer.Tick, Sub()
                                   Dim shown As T = Application.OpenForms.OfType(Of T).FirstOrDefault(Function(f) f.Visible AndAlso f.Modal)
                                   If shown Is Nothing Then Return
                                   timer.Stop()
                                   timer.Dispose()
                                   answer(shown)
                               End Sub
        timer.Start()
        Return timer
    End Function

    ''' <summary>
    ''' Raises a control's event as the user would, through its protected On... method.
    ''' </summary>
    Public Sub Raise(ByVal target As Control, ByVal method As String, ByVal e As EventArgs)
        target.GetType.GetMethod(method, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public, Nothing, {e.GetType}, Nothing).Invoke(target, {e})
    End Sub

End Module

''' <summary>
''' A parts host that records what a part sends it.
''' </summary>
Public Class RecordingHost
    Implements velvatix.UI.IPartHost

    Public ReadOnly Commands As New List(Of String)
    Public ReadOnly Args As New List(Of velvatix.Helper.velvatixCmdArgs)
    Public ReadOnly Messages As New List(Of String)
    Public ReadOnly Closed As New List(Of velvatix.UI.UIPart)

    Public Sub LaunchCmd(cmdShortCut As String, cmdArgs As velvatix.Helper.velvatixCmdArgs, Optional FormClosingHandler As FormClosingEventHandler = Nothing) Implements velvatix.UI.IPartHost.LaunchCmd
        Commands.Add(cmdShortCut)
        Args.Add(cmdArgs)
    End Sub

    Public Sub DisplayMsg(msg As String, ParamArray params() As Object) Implements velvatix.UI.IPartHost.DisplayMsg
        Messages.Add(String.Format(msg, params))
    End Sub

    Public Sub DisplayException(ex As Exception) Implements velvatix.UI.IPartHost.DisplayException
        Messages.Add(ex.Message)
    End Sub

    Public Sub PartClose(part As velvatix.UI.UIPart) Implements velvatix.UI.IPartHost.PartClose
        Closed.Add(part)
    End Sub

    Public Function FindPart(FunctionName As String, CmdArgs As velvatix.Helper.velvatixCmdArgs) As velvatix.UI.UIPart Implements velvatix.UI.IPartHost.FindPart
        Return Nothing
    End Function

End Class
