''' <summary>
''' The grids' column sets in velvatix_RFMSC, keyed by grid Id: each a Base64 text of the grid's
''' list of columns.
''' </summary>
Public Class ColumnSetRepository
    Inherits RFMSCRepository

    Protected Overrides ReadOnly Property TableCode() As String
        Get
            Return "GCS"
        End Get
    End Property

    ''' <summary>
    ''' The column set of the grid, or Nothing when there is none.
    ''' </summary>
    Public Function GetColumnSetFromServer(ByVal id As String) As String
        Return GetFromRepository(id)
    End Function

    Public Sub DeleteLayout(ByVal id As String)
        DeleteFromRepository(id)
    End Sub

End Class
