Imports System.Net
Imports System.Security
Imports velvatix.Helper.Context
Imports velvatix.UsrMan

''' <summary>
''' Logging in by a Windows Live access token: the sign-in service names the token's account.
''' </summary>
<Collection("Database")>
Public Class WindowsLiveLoginTests
    Implements IClassFixture(Of WindowsLiveServer)

    Public Sub New(ByVal server As WindowsLiveServer)
        ' Runs before each test. The LW1 mapping must exist before any token login, and the logout
        ' leaves no user behind from an earlier test.
        MapUser("LW1", Sub(user) user.WindowsLiveAccount = "wl1@live.example")
        velvatixPrincipal.Logout()
    End Sub

    <Fact>
    Public Sub ATokenOfAMappedAccountLogsIn()
        Assert.True(velvatixPrincipal.LoginByWindowsToken("tok-wl1"))
        Assert.Equal("LW1", velvatixContext.CurrentUserCode)
        velvatixPrincipal.Logout()
    End Sub

    <Fact>
    Public Sub AnUnknownTokenOrAnUnmappedAccountIsRefused()
        ' An unknown token fails at the sign-in service with a WebException. A known token whose
        ' account no user maps is refused with a SecurityException. Neither leaves a current user.
        Assert.Throws(Of WebException)(Function() velvatixPrincipal.LoginByWindowsToken("tok-unknown"))
        Assert.Throws(Of SecurityException)(Function() velvatixPrincipal.LoginByWindowsToken("tok-wl9"))
        Assert.Equal(String.Empty, velvatixContext.CurrentUserCode)
    End Sub

End Class
