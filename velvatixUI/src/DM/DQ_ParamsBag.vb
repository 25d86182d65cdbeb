' Bundles a Reference string and a TransType string, both starting empty.
Namespace DM
    Public Class DQ_ParamsBag
        Public Reference As String = String.Empty
        Public TransType As String = String.Empty
    End Class
End Namespace
