''' <summary>
''' Opens a file or address with the program the system gives it: the desktop's opener on Unix.
''' </summary>
Public Class Process_Launcher

    Public Shared Sub Process_Start(ByVal fileOrUrl As String)
        If Environment.OSVersion.Platform = PlatformID.Unix Then
            Process.Start(New ProcessStartInfo("xdg-open", """" & fileOrUrl & """") With {.UseShellExecute = False})
        Else
            Process.Start(New ProcessStartInfo(fileOrUrl) With {.UseShellExecute = True})
        End If
    End Sub

End Class
