''' <summary>
''' The part's command bar. The toolbar menu remembers the chosen button size and layout here, as
''' the name of its menu item, for every bar.
''' </summary>
Public Class ActionBar
    Inherits ToolStrip

    Public Shared _ActionBarSize As String = String.Empty
    Public Shared _ActionBarMode As String = String.Empty

    Public Sub New()
        MyBase.New()
    End Sub

End Class
