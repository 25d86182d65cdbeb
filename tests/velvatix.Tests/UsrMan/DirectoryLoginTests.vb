Imports System.Security
Imports velvatix.Helper.Context
Imports velvatix.UsrMan

''' <summary>
''' Logging in against OpenLDAP (Debian's slapd) with a user's DN.
''' </summary>
<Collection("Database")>
Public Class OpenLdapLoginTests
    Implements IClassFixture(Of OpenLdapServer)

    Private ReadOnly _server As OpenLdapServer

    Public Sub New(ByVal server As OpenLdapServer)
        _server = server
        MapUser("LO1", Sub(user) user.LDAPUserId = "lda1")
        ' LO2 has no mapping: lda2's entry names it in PhoebusID.
        MapUser("LO2", Sub(user) user.LDAPUserId = "")
        velvatixPrincipal.Logout()
    End Sub

    ''' <summary>
    ''' LoginOpenLDAP as cn=name under People, then the wait for the server to drop the connection.
    ''' </summary>
    Private Function Login(ByVal name As String, ByVal password As String, ByVal path As String) As Boolean
        Try
            Return velvatixPrincipal.LoginOpenLDAP("cn=" & name & "," & OpenLdapServer.People, password, path)
        Finally
            Settle()
        End Try
    End Function

    <Fact>
    Public Sub AMappedDirectoryUserLogsIn()
        Assert.True(Login("lda1", "secret1", _server.Url(OpenLdapServer.People)))
        Assert.Equal("LO1", velvatixContext.CurrentUserCode)
        velvatixPrincipal.Logout()
    End Sub

    <Fact>
    Public Sub AWrongPasswordOrAnUnmappedUserIsRefusedAndTheFourthAttemptStops()
        Dim path As String = _server.Url(OpenLdapServer.People)
        Dim wrong As Exception = Assert.ThrowsAny(Of Exception)(Function() Login("lda1", "wrong", path))
        Assert.Contains("Invalid Credentials", wrong.Message)
        Assert.Throws(Of SecurityException)(Function() Login("lda3", "secret3", path))
        Assert.ThrowsAny(Of Exception)(Function() Login("lda1", "wrong", path))
        ' The counter refuses the fourth attempt before it connects: there is nothing to wait for.
        Dim stopped As Exception = Assert.Throws(Of Exception)(Function() velvatixPrincipal.LoginOpenLDAP("cn=lda1," & OpenLdapServer.People, "secret1", path))
        Assert.Contains("3 times", stopped.Message)
        Assert.Equal(String.Empty, velvatixContext.CurrentUserCode)
        velvatixPrincipal.Logout()
    End Sub

    <Fact>
    Public Sub TheEntrysPhoebusIdNamesTheUserWithoutMapping()
        Assert.True(Login("lda2", "secret2", _server.Url("cn=lda2," & OpenLdapServer.People)))
        Assert.Equal("LO2", velvatixContext.CurrentUserCode)
        velvatixPrincipal.Logout()
    End Sub

End Class

''' <summary>
''' Logging in against Active Directory as DOMAIN\user.
''' </summary>
<Collection("Database")>
Public Class ActiveDirectoryLoginTests
    Implements IClassFixture(Of ActiveDirectoryServer)

    Private ReadOnly _server As ActiveDirectoryServer

    Public Sub New(ByVal server As ActiveDirectoryServer)
        _server = server
        MapUser("LA1", Sub(user) user.LDAPUserId = "ada1")
        velvatixPrincipal.Logout()
    End Sub

    ''' <summary>
    ''' LoginLDAP in the stand-in's domain, then the wait for the server to drop the connection.
    ''' </summary>
    Private Function Login(ByVal user As String, ByVal password As String) As Boolean
        Try
            Return velvatixPrincipal.LoginLDAP(user, password, ActiveDirectoryServer.Domain, _server.Url)
        Finally
            Settle()
        End Try
    End Function

    <Fact>
    Public Sub AMappedDomainUserLogsIn()
        Assert.True(Login("ada1", "adsecret1"))
        Assert.Equal("LA1", velvatixContext.CurrentUserCode)
        velvatixPrincipal.Logout()
    End Sub

    <Fact>
    Public Sub AWrongPasswordOrAnUnmappedUserIsRefused()
        Dim wrong As Exception = Assert.ThrowsAny(Of Exception)(Function() Login("ada1", "wrong"))
        Assert.StartsWith("Error authenticating user.", wrong.Message)
        Assert.Throws(Of SecurityException)(Function() Login("ada2", "adsecret2"))
        velvatixPrincipal.Logout()
        ' An empty password never reaches the directory, where it would be an unauthenticated bind.
        Dim empty As Exception = Assert.Throws(Of Exception)(Function() velvatixPrincipal.LoginLDAP("ada1", "", ActiveDirectoryServer.Domain, _server.Url))
        Assert.StartsWith("Can not login", empty.Message)
        Assert.Equal(String.Empty, velvatixContext.CurrentUserCode)
        velvatixPrincipal.Logout()
    End Sub

End Class
