Imports System.IO
Imports System.IO.Compression
Imports System.Text

''' <summary>
''' Deflate-compressed UTF-8 text in Base64, so that it holds no quote.
''' </summary>
Public Class Compressor

    Public Shared Function Compress(ByVal text As String) As String
        ' Nothing or empty text gives an empty string rather than an encoded empty stream, and
        ' Decompress maps empty back to empty.
        If String.IsNullOrEmpty(text) Then Return String.Empty
        Using ms As New MemoryStream
            Using z As New DeflateStream(ms, CompressionMode.Compress)
                Dim bytes() As Byte = Encoding.UTF8.GetBytes(text)
                z.Write(bytes, 0, bytes.Length)
            End Using
            ' ToArray is read only after the DeflateStream is disposed, because disposing writes
            ' its final block. ToArray still works on the closed MemoryStream.
            Return Convert.ToBase64String(ms.ToArray)
        End Using
    End Function

    Public Shared Function Decompress(ByVal text As String) As String
        If String.IsNullOrEmpty(text) Then Return String.Empty
        ' Expects Base64 of raw deflate data as Compress writes it. Other text throws in
        ' FromBase64String or while reading.
        Using z As New DeflateStream(New MemoryStream(Convert.FromBase64String(text)), CompressionMode.Decompress)
            Using r As New StreamReader(z, Encoding.UTF8)
                Return r.ReadToEnd
            End Using
        End Using
    End Function

End Class
