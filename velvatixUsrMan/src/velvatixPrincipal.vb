' Creates and installs the security principal after one of several authentication routes succeeds.
' Each Login method gets an identity from velvatixIdentity and, when it is authenticated, sets
' ApplicationContext.User, stores the principal under "_Principal_" in the client context and sets
' the DTB value to "***"; Permission.isPermited reads both of those values. Login, LoginOpenLDAP
' and LoginLDAP also count attempts in the shared _trial field, while the Google, mail,
' employee-code and Windows-token routes neither check nor reset it.
Imports Csla
Imports Csla.Security
Imports velvatix.Helper

<System.Serializable()> _
Public Class velvatixPrincipal
    Inherits BusinessPrincipalBase

    ''' <summary>
    ''' _trial is Shared, so one count covers every attempt in the process, not each user. Logout
    ''' and a successful login reset it.
    ''' </summary>
    Private Const maxTrial As Integer = 3
    Private Shared _trial As Integer = 0

    Private Sub New(ByVal identity As velvatixIdentity)
        MyBase.New(identity)
    End Sub

    Public Shared Function Login(ByVal username As String, ByVal password As String) As Boolean
        Dim info As ODInfo = ODInfoList.GetODInfo(username)
        ' The channel rules come before the attempt count, so a user refused here does not use up
        ' a trial: web users must come through the web client, and users with an LDAP id who are
        ' not web users must not.
        If info.IsWebUser AndAlso Not Context.velvatixContext.IsWebClient() Then
            Throw New System.Exception(String.Format(SatResourceProxy.ResStr("User {0} is allowed to login via web browser only"), username))
        End If
        If Not info.IsWebUser AndAlso Not String.IsNullOrEmpty(info.LDAPUserId) AndAlso Context.velvatixContext.IsWebClient() Then
            Throw New System.Exception(String.Format(SatResourceProxy.ResStr("User {0} is allowed to login via Windows Client or Excel UI only"), username))
        End If
        ' The count is raised before the credentials are checked, so after three failed attempts
        ' the fourth call throws without calling GetIdentity; a success at any point resets it to
        ' 0.
        Threading.Interlocked.Increment(_trial)
        If _trial > maxTrial Then Throw New System.Exception("You have entered a wrong password 3 times. Please contact Admin")
        Dim identity As velvatixIdentity = velvatixIdentity.GetIdentity(username, password)
        If identity.IsAuthenticated Then
            _trial = 0
            Dim principal As New velvatixPrincipal(identity)
            ApplicationContext.User = principal
            ApplicationContext.ClientContext.Item("_Principal_") = principal
            ' Permission.isPermited denies ordinary actions unless DTB holds this value, and
            ' MyPermission refetches its cached list whenever this value changes.
            ApplicationContext.ClientContext.Item("DTB") = "***"
        End If
        Return identity.IsAuthenticated
    End Function

    Public Shared Function LoginOpenLDAP(ByVal username As String, ByVal password As String, ByVal path As String) As Boolean
        Threading.Interlocked.Increment(_trial)
        If _trial > maxTrial Then Throw New System.Exception("You have entered a wrong password 3 times. Please contact Admin")
        Dim identity As velvatixIdentity = velvatixIdentity.GetIdentityOpenLDAP(username, password, path)
        If identity.IsAuthenticated Then
            _trial = 0
            Dim principal As New velvatixPrincipal(identity)
            ApplicationContext.User = principal
            ApplicationContext.ClientContext.Item("_Principal_") = principal
            ApplicationContext.ClientContext.Item("DTB") = "***"
        End If
        Return identity.IsAuthenticated
    End Function

    Public Shared Function LoginLDAP(ByVal username As String, ByVal password As String, ByVal domain As String, ByVal path As String) As Boolean
        Threading.Interlocked.Increment(_trial)
        If _trial > maxTrial Then Throw New System.Exception("You have entered a wrong password 3 times. Please contact Admin")
        Dim identity As velvatixIdentity = velvatixIdentity.GetIdentityAD(username, password, domain, path)
        If identity.IsAuthenticated Then
            _trial = 0
            Dim principal As New velvatixPrincipal(identity)
            ApplicationContext.User = principal
            ApplicationContext.ClientContext.Item("_Principal_") = principal
            ApplicationContext.ClientContext.Item("DTB") = "***"
        End If
        Return identity.IsAuthenticated
    End Function

    Public Shared Function LoginGoogleAccount(ByVal username As String, ByVal password As String) As Boolean
        Dim identity As velvatixIdentity = velvatixIdentity.GetIdentityGoogleAccount(username, password)
        If identity.IsAuthenticated Then
            Dim principal As New velvatixPrincipal(identity)
            ApplicationContext.User = principal
            ApplicationContext.ClientContext.Item("_Principal_") = principal
            ApplicationContext.ClientContext.Item("DTB") = "***"
        End If
        Return identity.IsAuthenticated
    End Function

    Public Shared Function LoginMailAccount(ByVal username As String, ByVal password As String, ByVal mailserver As String, ByVal port As String, ByVal ssl As Boolean, ByVal _acknowledgementEmail As String) As Boolean
        ' CInt throws on a port that is not numeric before any authentication is tried.
        Dim identity As velvatixIdentity = velvatixIdentity.GetIdentityMailAccount(username, password, mailserver, CInt(port), ssl, _acknowledgementEmail)
        If identity.IsAuthenticated Then
            Dim principal As New velvatixPrincipal(identity)
            ApplicationContext.User = principal
            ApplicationContext.ClientContext.Item("_Principal_") = principal
            ApplicationContext.ClientContext.Item("DTB") = "***"
        End If
        Return identity.IsAuthenticated
    End Function

    Public Shared Function LoginByEmplCode(ByVal username As String, ByVal password As String) As Boolean
        Dim identity As velvatixIdentity = velvatixIdentity.GetIdentityByEmplCode(username, password)
        If identity.IsAuthenticated Then
            Dim principal As New velvatixPrincipal(identity)
            ApplicationContext.User = principal
            ApplicationContext.ClientContext.Item("_Principal_") = principal
            ApplicationContext.ClientContext.Item("DTB") = "***"
        End If
        Return identity.IsAuthenticated
    End Function

    Public Shared Function LoginByWindowsToken(ByVal access_token As String) As Boolean
        ' The token is resolved to an account first, and only that account is passed on to build
        ' the identity.
        Dim account As WindowsLiveAccount = WindowsLiveAccount.GetWindowsLiveAccount(access_token)
        Dim identity As velvatixIdentity = velvatixIdentity.GetIdentityWindowsLiveAccount(account)
        If identity.IsAuthenticated Then
            Dim principal As New velvatixPrincipal(identity)
            ApplicationContext.User = principal
            ApplicationContext.ClientContext.Item("_Principal_") = principal
            ApplicationContext.ClientContext.Item("DTB") = "***"
        End If
        Return identity.IsAuthenticated
    End Function

    ''' <summary>
    ''' Replaces both the client-context principal and ApplicationContext.User with an
    ''' unauthenticated one and resets the shared attempt count; the DTB value and the cached
    ''' permission list in the client context are left as they are.
    ''' </summary>
    Public Shared Sub Logout()
        Dim identity As velvatixIdentity = velvatixIdentity.UnauthenticatedIdentity()
        Dim principal As New velvatixPrincipal(identity)
        ApplicationContext.ClientContext.Item("_Principal_") = principal
        ApplicationContext.User = principal
        _trial = 0
    End Sub

    ''' <summary>
    ''' CType throws when the identity is not a velvatixIdentity.
    ''' </summary>
    Public Overrides Function IsInRole(ByVal role As String) As Boolean
        Dim ident As velvatixIdentity = CType(Identity, velvatixIdentity)
        Return ident.IsInRole(role)
    End Function

End Class
