''' <summary>
''' The part's command bar: a button for each command the part offers, sent through the part's
''' LaunchPartCommand so that the user's rights are checked. Its right-click menu switches the
''' buttons' size and layout and remembers the choice, as the name of its menu item, for every bar.
''' </summary>
Public Class ActionBar
    Inherits ToolStrip

    Public Shared _ActionBarSize As String = String.Empty
    Public Shared _ActionBarMode As String = String.Empty

    Private ReadOnly _menu As New ToolBarContextMenu

    Public Sub New()
        MyBase.New()
        GripStyle = ToolStripGripStyle.Hidden
        _menu.Target = Me
    End Sub

    ''' <summary>
    ''' Shows a button for each command, "|" as a separator, in the remembered size and layout.
    ''' </summary>
    Public Sub ShowCommands(ByVal commands As IEnumerable(Of String), ByVal part As UIPart)
        Items.Clear()
        For Each cmd As String In commands
            If cmd = "|" Then
                Items.Add(New ToolStripSeparator)
            Else
                Dim button As New ToolStripButton With {.Name = "btn" & cmd, .Text = Helper.SatResourceProxy.ResStr(cmd), .Tag = cmd}
                AddHandler button.Click, Sub() part.LaunchPartCommand(cmd)
                Items.Add(button)
            End If
        Next
        For Each remembered As String In {_ActionBarSize, _ActionBarMode}
            Dim item As ToolStripItem = _menu.CMS.Items(remembered)
            If item IsNot Nothing Then item.PerformClick()
        Next
    End Sub

End Class
