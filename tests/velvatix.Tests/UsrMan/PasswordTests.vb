Imports velvatix.UsrMan

''' <summary>
''' The password policy, changing one's own password and resetting a user's.
''' </summary>
<Collection("Database")>
Public Class PasswordTests

    ''' <summary>
    ''' Clears the cache first so that the fetch reads the stored rules, then sets the three rules.
    ''' It saves only when a value actually changed.
    ''' </summary>
    Private Shared Sub SetPolicy(ByVal minimum As String, ByVal number As Boolean, ByVal noReuse As Boolean)
        PasswordRules.InvalidateCache()
        Dim rules As PasswordRules = PasswordRules.GetPasswordRules
        rules.MinimumPasswordLength = minimum
        rules.MustHaveNumber = number
        rules.DonotUseOldPassword = noReuse
        If rules.IsDirty Then rules.Save()
    End Sub

    <Fact>
    Public Sub ThePolicyIsSavedAndReadBackAndChecksAPassword()
        SetPolicy("6", True, False)
        Try
            PasswordRules.InvalidateCache()
            Assert.True(PasswordRules.Exists)
            Assert.Equal("6", PasswordRules.GetPasswordRules.MinimumPasswordLength)
            Dim warning As String = String.Empty
            ' " abc " breaks both rules, and the warning names the minimum length and the number.
            ' "abcdef1", with 7 characters and a digit, passes.
            Assert.False(PasswordRules.IsPasswordObeyedRules(" abc ", warning))
            Assert.Contains("minimum length", warning)
            Assert.Contains("number", warning)
            Assert.True(PasswordRules.IsPasswordObeyedRules("abcdef1", warning))
        Finally
            ' Restores an empty minimum with both checks off, so that other tests see no policy.
            SetPolicy("", False, False)
        End Try
    End Sub

    <Fact>
    Public Sub AUserChangesHisPasswordOnceAndNotBackToAnOldOne()
        Assert.True(LoginAs("VELVATIX", SuperUserPassword))
        Dim user As OD = OD.NewOD("PW1")
        user.Name = "Changer"
        user.RoleId = "ADM"
        user.Password = "first1"
        user.Save()
        ' The no-reuse rule is switched on only after PW1 has been saved with first1.
        SetPolicy("", False, True)
        Try
            Assert.True(LoginAs("PW1", "first1"))
            ' ApplyNewPassword acts for the user who is logged in. A wrong old password throws a
            ' SecurityException or a subtype, and so does setting second2 again while it is
            ' already current.
            Assert.ThrowsAny(Of System.Security.SecurityException)(Sub() OD.ApplyNewPassword("wrong", "second2"))
            OD.ApplyNewPassword("first1", "second2")
            Assert.ThrowsAny(Of System.Security.SecurityException)(Sub() OD.ApplyNewPassword("second2", "second2"))
            Assert.True(LoginAs("PW1", "second2"))
            ' After the change the old password no longer logs in.
            Assert.False(LoginAs("PW1", "first1"))
        Finally
            SetPolicy("", False, False)
            velvatixPrincipal.Logout()
        End Try
    End Sub

    <Fact>
    Public Sub TheSuperUserResetsAPasswordToEmpty()
        Assert.True(LoginAs("VELVATIX", SuperUserPassword))
        Dim user As OD = OD.NewOD("PW2")
        user.Name = "Forgetful"
        user.RoleId = "ADM"
        user.Password = "secret"
        user.Save()
        ' CanResetPassword is True while the super user is logged in, and False once PW2, whose
        ' password is now empty, has logged in.
        Assert.True(OD.CanResetPassword)
        OD.GetOD("PW2").ResetPassword()
        Assert.True(LoginAs("PW2", String.Empty))
        Assert.False(OD.CanResetPassword)
        velvatixPrincipal.Logout()
    End Sub

End Class
