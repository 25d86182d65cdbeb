Imports System.Security.Cryptography
Imports System.Text

''' <summary>
''' One-way hash of passwords: SHA-1 of the UTF-8 text in Base64, 28 characters.
''' </summary>
Public Class velvatixHash

    Public Shared Function Hash(ByVal text As String) As String
        Using sha As SHA1 = SHA1.Create()
            Return Convert.ToBase64String(sha.ComputeHash(Encoding.UTF8.GetBytes(If(text, String.Empty))))
        End Using
    End Function

End Class
