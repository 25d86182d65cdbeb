Imports velvatix.UsrMan

''' <summary>
''' Data-access groups: which groups the user's role may see.
''' </summary>
<Collection("Database")>
Public Class DataAccessGroupTests

    ''' <summary>
    ''' Creates and saves a data-access group named "Group " plus its id, with the given EI flag and
    ''' each listed role assigned. The tests pass "I" for a group that lets only its roles in and
    ''' "E" for one that keeps its roles out.
    ''' </summary>
    Private Shared Sub SaveGroup(ByVal id As String, ByVal ei As String, ByVal ParamArray roles() As String)
        Dim group As DA = DA.NewDA(id)
        group.Name = "Group " & id
        group.EI = ei
        For Each role As String In roles
            group.AssignRole(role)
        Next
        group.Save()
    End Sub

    <Fact>
    Public Sub AGroupIsKeptWithItsRolesAndListed()
        SaveGroup("DM1", "I", "ADM")
        Dim group As DA = DA.GetDA("DM1")
        ' ADM's description is Administrators, and Single also checks that exactly one role was
        ' kept.
        Assert.Equal("Administrators", group.Roles.Single.Description)
        group.RemoveRole("ADM")
        group.Save()
        Assert.Empty(DA.GetDA("DM1").Roles)
        Assert.Equal("Group DM1", DAInfoList.GetDescription("DM1"))
        ' A range that holds no groups exports nothing, so the count is 0.
        Assert.Equal(0, DAInfoList.TransferOut("ZZ", "ZZ", IO.Path.GetTempFileName))
        DA.DeleteDA("DM1")
        Assert.False(DA.Exists("DM1"))
    End Sub

    <Fact>
    Public Sub IncludeAdmitsOnlyTheListedRolesAndExcludeKeepsThemOut()
        Assert.True(LoginAs("VELVATIX", SuperUserPassword))
        Dim other As OG = OG.NewOG("OTH")
        other.RoleName = "Others"
        other.Save()
        SaveGroup("DI1", "I", "ADM")
        SaveGroup("DI2", "I", "OTH")
        SaveGroup("DE1", "E", "ADM")
        SaveGroup("DE2", "E", "OTH")
        Assert.True(DAG.CanAccess("DI2"))
        Assert.True(LoginAs("USR", "velvatix"))
        ' USR is in ADM, which gives a worked case for each flag: DI1 includes ADM, so yes; DI2
        ' includes only OTH, so no; DE1 excludes ADM, so no; DE2 excludes only OTH, so yes. Empty
        ' and unknown ids are let through.
        Assert.True(DAG.CanAccess("DI1"))
        Assert.False(DAG.CanAccess("DI2"))
        Assert.False(DAG.CanAccess("DE1"))
        Assert.True(DAG.CanAccess("DE2"))
        Assert.True(DAG.CanAccess(String.Empty))
        Assert.True(DAG.CanAccess("UNKNOWN"))
        ' The filter wraps the id of each group the user may reach, each followed by "|", between
        ' "<<" and "|!". DI2 must be absent.
        Dim filter As String = DAG.GetMyDAGAsParameters
        Assert.StartsWith("<<", filter)
        Assert.EndsWith("|!", filter)
        Assert.Contains("DI1|", filter)
        Assert.Contains("DE2|", filter)
        Assert.DoesNotContain("DI2|", filter)
        velvatixPrincipal.Logout()
    End Sub

End Class
