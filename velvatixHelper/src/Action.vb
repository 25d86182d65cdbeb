''' <summary>
''' The commands of the reference-data editor.
''' </summary>
Public Class Action

    ''' <summary>
    ''' The commands every reference record offers, "|" separating groups.
    ''' </summary>
    Public Shared Function StandardReferenceCommands() As String()
        Return New String() {"Create", "Amend", "Copy", "Delete", "|", "TransferIn", "TransferOut"}
    End Function

End Class
