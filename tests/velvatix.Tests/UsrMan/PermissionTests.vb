Imports velvatix.UsrMan

''' <summary>
''' Whether the user who is logged in may run an action.
''' </summary>
<Collection("Database")>
Public Class PermissionTests

    <Fact>
    Public Sub AUserMayRunWhatHisRoleAllowsAndNoUserManagement()
        ' An empty or unknown action reads the role's default flag, Y for the seed group.
        Assert.True(LoginAs("USR", "velvatix"))
        ' USR may run the workflow action and FreeAccess, but not OD.Create, which belongs to user
        ' management.
        Assert.True(Permission.isPermited("velvatix.BO.WF.WFI.Examine"))
        Assert.True(Permission.isPermited(String.Empty))
        Assert.True(Permission.isPermited("FreeAccess"))
        Assert.False(Permission.isPermited("velvatix.UsrMan.OD.Create"))
        Assert.True(Permission.isPermited("NOSUCH.PART"))
        velvatixPrincipal.Logout()
    End Sub

    <Fact>
    Public Sub ABlankFlagFallsBackToItsFamilyAndNOverridesIt()
        ' Group PF allows the DOL family and denies its DELETE command. Amend has no flag of its
        ' own, so it takes the family's Y, while Delete takes its own N.
        Assert.True(LoginInNewGroup("PF", "VELVATIX.BO.DM.DOL=Y", "VELVATIX.BO.DM.DOL.DELETE=N"))
        Assert.True(Permission.isPermited("velvatix.BO.DM.DOL.Amend"))
        Assert.False(Permission.isPermited("velvatix.BO.DM.DOL.Delete"))
        ' Actions that PF was never granted are refused, and unlike for USR, so are empty and
        ' unknown ones.
        Assert.False(Permission.isPermited("velvatix.BO.WF.WFI"))
        Assert.False(Permission.isPermited("NOSUCH.PART"))
        Assert.False(Permission.isPermited(String.Empty))
        velvatixPrincipal.Logout()
    End Sub

    <Fact>
    Public Sub TheSuperUserMayRunUserManagementAndOpenTheScreensWithoutTheirCommands()
        Assert.True(LoginAs("VELVATIX", SuperUserPassword))
        ' The super user may run the user-management commands and open WFI, but not WFI.Examine,
        ' and an empty action is refused.
        Assert.True(Permission.isPermited("velvatix.UsrMan.OD.Create"))
        Assert.True(Permission.isPermited("velvatix.UsrMan.OD.ResetPassword"))
        Assert.True(Permission.isPermited("velvatix.BO.WF.WFI"))
        Assert.False(Permission.isPermited("velvatix.BO.WF.WFI.Examine"))
        Assert.False(Permission.isPermited(String.Empty))
        velvatixPrincipal.Logout()
    End Sub

    <Fact>
    Public Sub EveryActionIsListedWithItsRight()
        Assert.True(LoginAs("USR", "velvatix"))
        Dim list As List(Of PermissionInfo) = OPDictionary.PermissionInfoList
        ' The list has one entry per dictionary row. Description holds the logged-in user's right
        ' as the text True or False, so USR gets True for WFI and False for OD.
        Assert.Equal(XElement.Parse(OPDictionary.Dictionary).Elements("row").Count, list.Count)
        Assert.Equal("True", list.Single(Function(p) p.Code = "VELVATIX.BO.WF.WFI").Description)
        Assert.Equal("False", list.Single(Function(p) p.Code = "VELVATIX.USRMAN.OD").Description)
        velvatixPrincipal.Logout()
    End Sub

End Class
