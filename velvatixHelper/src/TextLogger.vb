Imports System.IO
Imports System.Text

''' <summary>
''' The program's log: lines are kept until Flush appends them to velvatix.log in the temp folder.
''' </summary>
Public Class TextLogger

    ''' <summary>
    ''' A single buffer shared by all threads, and touched only under _lock.
    ''' </summary>
    Private Shared ReadOnly _buffer As New StringBuilder
    Private Shared ReadOnly _lock As New Object

    Private Shared ReadOnly Property LogFile() As String
        Get
            ' The temp folder of the account the process runs under.
            Return Path.Combine(Path.GetTempPath(), "velvatix.log")
        End Get
    End Property

    Public Shared Sub Log(ByVal message As String)
        SyncLock _lock
            ' Each entry is one line, prefixed with the local time to the second.
            _buffer.AppendFormat("{0:yyyy-MM-dd HH:mm:ss} {1}", Now, message).AppendLine()
        End SyncLock
    End Sub

    Public Shared Sub Log(ByVal format As String, ByVal ParamArray args() As Object)
        ' The message is formatted before it is logged, so the braces in format must match args.
        Log(String.Format(format, args))
    End Sub

    Public Shared Sub Log(ByVal ex As Exception)
        Log(ex.ToString)
        ' An exception is flushed at once so that it reaches the file without waiting for a later
        ' Flush.
        Flush()
    End Sub

    Public Shared Sub Debug(ByVal format As String, ByVal ParamArray args() As Object)
        System.Diagnostics.Debug.WriteLine(String.Format(format, args))
    End Sub

    Public Shared Sub Flush()
        SyncLock _lock
            ' When nothing is buffered, the file is not touched.
            If _buffer.Length = 0 Then Return
            Try
                File.AppendAllText(LogFile, _buffer.ToString)
                ' The buffer is cleared only after a successful append. After an IOException the
                ' lines remain and are written by the next Flush.
                _buffer.Clear()
            Catch ex As IOException
            End Try
        End SyncLock
    End Sub

End Class
