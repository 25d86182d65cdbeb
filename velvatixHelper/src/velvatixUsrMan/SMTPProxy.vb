Imports System.Configuration
Imports System.Net
Imports System.Net.Mail

Namespace velvatixUsrMan.Mail

    ''' <summary>
    ''' Sends mail through an SMTP server with a user's credentials; a sent mail proves them.
    ''' </summary>
    Public Class SMTPProxy

        Private ReadOnly _client As SmtpClient

        Private Sub New(ByVal server As String, ByVal port As Integer, ByVal user As String, ByVal password As String, ByVal ssl As Boolean, ByVal authenticate As Boolean)
            _client = New SmtpClient(server, port)
            _client.EnableSsl = ssl
            If authenticate Then _client.Credentials = New NetworkCredential(user, password)
        End Sub

        ''' <summary>
        ''' Gmail's server, port and TLS come from the settings GMailSmtpServer, GMailSmtpPort and GMailSmtpSsl.
        ''' </summary>
        Public Shared Function GetGMailProxy(ByVal user As String, ByVal password As String) As SMTPProxy
            Dim settings = ConfigurationManager.AppSettings
            Return New SMTPProxy(If(settings("GMailSmtpServer"), "smtp.gmail.com"), CInt(If(settings("GMailSmtpPort"), "587")),
                                 user, password, CBool(If(settings("GMailSmtpSsl"), "True")), True)
        End Function

        Public Shared Function GetSMTPProxy(ByVal server As String, ByVal port As Integer, ByVal user As String, ByVal password As String, ByVal ssl As Boolean, ByVal authenticate As Boolean) As SMTPProxy
            Return New SMTPProxy(server, port, user, password, ssl, authenticate)
        End Function

        ''' <summary>
        ''' True when the server took the mail.
        ''' </summary>
        Public Function Send(ByVal from As String, ByVal [to] As String, ByVal subject As String, ByVal body As String, ByVal id As String) As Boolean
            Try
                Using msg As New MailMessage(from, [to], subject, body)
                    msg.Headers.Add("X-Velvatix-Id", id)
                    _client.Send(msg)
                End Using
                Return True
            Catch ex As Exception
                TextLogger.Log(ex)
                Return False
            End Try
        End Function

    End Class

End Namespace
