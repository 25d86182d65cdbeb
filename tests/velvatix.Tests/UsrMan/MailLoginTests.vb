Imports System.Security
Imports velvatix.Helper.Context
Imports velvatix.UsrMan

''' <summary>
''' Logging in by a Gmail or other mail account: a notice mail sent with the account proves it.
''' </summary>
<Collection("Database")>
Public Class MailLoginTests
    Implements IClassFixture(Of MailServer)

    Private ReadOnly _server As MailServer

    ''' <summary>
    ''' Runs before each test, but MapUser saves LG1 and LM1 only the first time in the run. The
    ''' Logout leaves each test starting with nobody logged in.
    ''' </summary>
    Public Sub New(ByVal server As MailServer)
        _server = server
        ' A Google account is matched to its user through LDAPUserId, while the other mail account
        ' is matched through Email.
        MapUser("LG1", Sub(user) user.LDAPUserId = "gm1@gmail.example")
        MapUser("LM1", Sub(user) user.Email = "ml1@mail.example")
        velvatixPrincipal.Logout()
    End Sub

    <Fact>
    Public Sub AMappedGoogleAccountLogsIn()
        Assert.True(velvatixPrincipal.LoginGoogleAccount("gm1@gmail.example", "gmsecret"))
        Assert.Equal("LG1", velvatixContext.CurrentUserCode)
        Assert.True(_server.Received("gm1@gmail.example", "login-notice@mailhost.example"))
        velvatixPrincipal.Logout()
    End Sub

    <Fact>
    Public Sub AGoogleAccountWithAWrongPasswordOrUnmappedIsRefused()
        ' A wrong password throws a plain Exception, and an account that no user maps to throws
        ' SecurityException. Either way nobody is logged in afterwards.
        Assert.Throws(Of Exception)(Function() velvatixPrincipal.LoginGoogleAccount("gm1@gmail.example", "wrong"))
        Assert.Throws(Of SecurityException)(Function() velvatixPrincipal.LoginGoogleAccount("gm9@gmail.example", "gmsecret"))
        Assert.Equal(String.Empty, velvatixContext.CurrentUserCode)
    End Sub

    <Fact>
    Public Sub AMappedMailAccountLogsInAndTheNoticeGoesToTheAcknowledgementAddress()
        Assert.True(velvatixPrincipal.LoginMailAccount("ml1@mail.example", "mlsecret", "127.0.0.1", _server.Port.ToString, False, "notice@mail.example"))
        Assert.Equal("LM1", velvatixContext.CurrentUserCode)
        Assert.True(_server.Received("ml1@mail.example", "notice@mail.example"))
        velvatixPrincipal.Logout()
    End Sub

    <Fact>
    Public Sub WithoutAnAcknowledgementAddressTheNoticeGoesToTheUser()
        Assert.True(velvatixPrincipal.LoginMailAccount("ml1@mail.example", "mlsecret", "127.0.0.1", _server.Port.ToString, False, "none"))
        Assert.True(_server.Received("ml1@mail.example", "ml1@mail.example"))
        velvatixPrincipal.Logout()
    End Sub

    <Fact>
    Public Sub AMailAccountWithAWrongPasswordOrUnmappedIsRefused()
        Assert.Throws(Of Exception)(Function() velvatixPrincipal.LoginMailAccount("ml1@mail.example", "wrong", "127.0.0.1", _server.Port.ToString, False, "notice@mail.example"))
        Assert.Throws(Of SecurityException)(Function() velvatixPrincipal.LoginMailAccount("ml9@mail.example", "mlsecret", "127.0.0.1", _server.Port.ToString, False, "notice@mail.example"))
        Assert.Equal(String.Empty, velvatixContext.CurrentUserCode)
    End Sub

End Class
