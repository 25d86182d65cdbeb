' Exposes one dictionary entry through IInfo: Code is the action id, LookUp its position and
' Description the current user's permission as text; InvalidateCache clears the cached permission
' list rather than anything held here.
Imports velvatix.Helper

Public Class PermissionInfo
    Implements IInfo

    Friend _code As String
    Friend _lookUp As String
    Friend _description As String

    Public ReadOnly Property Code() As String Implements IInfo.Code
        Get
            Return _code
        End Get
    End Property

    Public ReadOnly Property LookUp() As String Implements IInfo.LookUp
        Get
            Return _lookUp
        End Get
    End Property

    Public ReadOnly Property Description() As String Implements IInfo.Description
        Get
            Return _description
        End Get
    End Property

    Public Sub InvalidateCache() Implements IInfo.InvalidateCache
        Permission.InvalidateCache()
    End Sub

End Class
