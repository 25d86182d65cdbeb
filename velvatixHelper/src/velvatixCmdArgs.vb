''' <summary>
''' A command for the parts host: its shortcut, the id or business object it works on, and where
''' its window opens (_window 0 docked, 1 a window of its own, 2 a dialog).
''' </summary>
Public Class velvatixCmdArgs

    Public _window As Integer
    Private ReadOnly _shortCut As String
    Private ReadOnly _id As String
    Private ReadOnly _bo As Object

    Public Sub New(ByVal shortCut As String, ByVal id As String)
        _shortCut = shortCut
        _id = id
    End Sub

    Public Sub New(ByVal shortCut As String, ByVal bo As Object)
        _shortCut = shortCut
        _bo = bo
        _id = TryCast(bo, String)
    End Sub

    Public ReadOnly Property ShortCut() As String
        Get
            Return _shortCut
        End Get
    End Property

    Public ReadOnly Property ID() As String
        Get
            Return _id
        End Get
    End Property

    Public ReadOnly Property BO() As Object
        Get
            Return _bo
        End Get
    End Property

End Class
