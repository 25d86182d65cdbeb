Imports velvatix.Helper.Context
Imports velvatix.UsrMan

''' <summary>
''' Logging in against the users of SSINSTAL, and the rules the login keeps.
''' </summary>
<Collection("Database")>
Public Class LoginTests

    <Fact>
    Public Sub TheSeedUserLogsInWithHisRoleAndOut()
        Assert.True(LoginAs("USR", "velvatix"))
        Assert.Equal("USR", velvatixContext.CurrentUserCode)
        ' USR's role is ADM, so IsInRole answers for ADM and not for any other role such as XYZ.
        Assert.True(Csla.ApplicationContext.User.IsInRole("ADM"))
        Assert.False(Csla.ApplicationContext.User.IsInRole("XYZ"))
        ' Logging in again while already logged in succeeds all three times. Four successes in a
        ' row never reach the limit that stops a fourth failed attempt.
        For attempt As Integer = 1 To 3
            Assert.True(velvatixPrincipal.Login("USR", "velvatix"))
        Next
        velvatixPrincipal.Logout()
        ' After Logout the principal is no longer authenticated, and the current user code is an
        ' empty string rather than Nothing.
        Assert.False(Csla.ApplicationContext.User.Identity.IsAuthenticated)
        Assert.Equal(String.Empty, velvatixContext.CurrentUserCode)
    End Sub

    <Fact>
    Public Sub AWrongPasswordIsRefusedAndTheFourthAttemptStops()
        ' Three refusals in a row: a wrong password twice, then the unknown user NOB, which counts
        ' like the others.
        Assert.False(LoginAs("USR", "wrong"))
        Assert.False(velvatixPrincipal.Login("USR", "wrong"))
        Assert.False(velvatixPrincipal.Login("NOB", "velvatix"))
        ' The fourth attempt throws instead of returning False, even though the password is right.
        Assert.Throws(Of Exception)(Function() velvatixPrincipal.Login("USR", "velvatix"))
        velvatixPrincipal.Logout()
    End Sub

    <Fact>
    Public Sub ASuspendedOrClosedAccountIsRefused()
        Assert.True(LoginAs("VELVATIX", SuperUserPassword))
        ' The ids become LSS and LSC. Suspend "S" and "C" each keep the user out although the
        ' password matches.
        For Each state As String In {"S", "C"}
            Dim user As OD = OD.NewOD("LS" & state)
            user.Name = "Suspended"
            user.RoleId = "ADM"
            user.Password = "pw"
            user.Suspend = state
            user.Save()
        Next
        Assert.False(LoginAs("LSS", "pw"))
        Assert.False(LoginAs("LSC", "pw"))
        velvatixPrincipal.Logout()
    End Sub

    <Fact>
    Public Sub AUserLogsInByEmployeeCode()
        Assert.True(LoginAs("VELVATIX", SuperUserPassword))
        Dim user As OD = OD.NewOD("LE1")
        user.Name = "Employee"
        user.RoleId = "ADM"
        user.EmplCode = "E-100"
        user.Password = "pw"
        user.Save()
        velvatixPrincipal.Logout()
        ' LoginByEmplCode finds the user through EmplCode E-100 and logs in as LE1. An unknown
        ' code throws SecurityException rather than returning False.
        Assert.True(velvatixPrincipal.LoginByEmplCode("E-100", "pw"))
        Assert.Equal("LE1", velvatixContext.CurrentUserCode)
        Assert.Throws(Of Security.SecurityException)(Function() velvatixPrincipal.LoginByEmplCode("E-999", "pw"))
        velvatixPrincipal.Logout()
    End Sub

End Class
