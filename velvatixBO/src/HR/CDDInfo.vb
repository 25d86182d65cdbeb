Imports Csla

Namespace HR

    ''' <summary>
    ''' A candidate, read-only: whether it is hired and the employee code it was given.
    ''' </summary>
    <Serializable()> _
    Public Class CDDInfo
        Inherits ReadOnlyBase(Of CDDInfo)

#Region " Business Methods "

        Private _hired As Boolean
        Private _emplCode As String = String.Empty

        Public ReadOnly Property Hired() As Boolean
            Get
                Return _hired
            End Get
        End Property

        Public ReadOnly Property EmplCode() As String
            Get
                Return _emplCode
            End Get
        End Property

#End Region

#Region " Constructor "

        Private Sub New()
            ' prevent direct creation
        End Sub

#End Region

    End Class

End Namespace
