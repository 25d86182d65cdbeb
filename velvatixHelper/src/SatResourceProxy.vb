''' <summary>
''' The program's localized texts. The program ships no satellite texts, so a key is its own
''' text: the keys are English sentences or codes.
''' </summary>
Public Module SatResourceProxy

    Public Function ResStr(ByVal key As String) As String
        Return If(key, String.Empty)
    End Function

End Module
