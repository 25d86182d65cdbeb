Namespace Context

    ''' <summary>
    ''' Who is logged in and where the program runs.
    ''' </summary>
    Public Class velvatixContext

        Public Shared Function CurrentUserCode() As String
            Dim user As Security.Principal.IPrincipal = Csla.ApplicationContext.User
            If user Is Nothing OrElse user.Identity Is Nothing Then Return String.Empty
            Return If(user.Identity.Name, String.Empty)
        End Function

        ''' <summary>
        ''' The ledger the session works in: the database code that the login sets.
        ''' </summary>
        Public Shared Function CurrentLDG() As String
            Return CStr(Csla.ApplicationContext.ClientContext("DTB"))
        End Function

        ''' <summary>
        ''' Screens show raw keys instead of captions.
        ''' </summary>
        Public Shared Property DebugMode As Boolean

        ''' <summary>
        ''' The font of the user's text boxes.
        ''' </summary>
        Public Shared Property Font_Textbox As System.Drawing.Font = System.Windows.Forms.Control.DefaultFont

        ''' <summary>
        ''' True inside the web client, where an HTTP request is being served.
        ''' </summary>
        Public Shared Function IsWebClient() As Boolean
            Return System.Web.HttpContext.Current IsNot Nothing
        End Function

    End Class

End Namespace
