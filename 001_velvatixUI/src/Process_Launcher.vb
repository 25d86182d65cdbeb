''' <summary>
''' Opens a file or address with the program the system gives it.
''' </summary>
Public Class Process_Launcher

    Public Shared Sub Process_Start(ByVal fileOrUrl As String)
        Process.Start(New ProcessStartInfo(fileOrUrl) With {.UseShellExecute = True})
    End Sub

End Class
