Imports System.IO
Imports velvatix.UsrMan

''' <summary>
''' Maintaining users, groups and role rights: create, fetch, save, clone, delete, the lookup
''' lists and their export.
''' </summary>
<Collection("Database")>
Public Class MaintenanceTests

    ''' <summary>
    ''' xUnit builds the class anew for each test, so every test starts logged in as the super user.
    ''' </summary>
    Public Sub New()
        Assert.True(LoginAs("VELVATIX", SuperUserPassword))
    End Sub

    <Fact>
    Public Sub AUserIsCreatedClonedExportedAndDeleted()
        Dim user As OD = OD.NewOD("MU1")
        user.Name = "Maintained"
        user.RoleId = "ADM"
        user.Email = "mu1@example.org"
        user.Save()
        Assert.Equal("mu1@example.org", OD.GetOD("MU1").Email)
        ' CloneOD copies the fetched user under the id MU2, so MU2 carries the name Maintained.
        OD.GetOD("MU1").CloneOD("MU2").Save()
        Assert.Equal("Maintained", ODInfoList.GetName("MU2"))
        Dim file As String = Path.GetTempFileName
        ' Both bounds of the range are taken, so MU1 to MU2 exports 2 users into the file, and
        ' MU1's email is among them. An empty range such as ZZ1 to ZZ2 returns 0.
        Assert.Equal(2, ODInfoList.TransferOut("MU1", "MU2", file))
        Assert.Contains("mu1@example.org", IO.File.ReadAllText(file))
        Assert.Equal(0, ODInfoList.TransferOut("ZZ1", "ZZ2", file))
        OD.DeleteOD("MU2")
        ' Deleting the clone leaves the original in place.
        Assert.False(OD.Exists("MU2"))
        Assert.True(OD.Exists("MU1"))
    End Sub

    <Fact>
    Public Sub AUserNeedsAKnownGroupAndAShortId()
        Dim user As OD = OD.NewOD("MU3")
        user.Name = "Orphan"
        user.RoleId = "NOG"
        ' RoleId NOG names no known group, so the user is invalid, and Save throws
        ' ValidationException instead of writing.
        Assert.False(user.IsValid)
        Assert.Throws(Of Csla.Validation.ValidationException)(Function() user.Save())
        ' An id as long as TOOLONG makes a new user invalid.
        Assert.False(OD.NewOD("TOOLONG").IsValid)
        ' Deleting the super user VELVATIX is refused with ValidationException.
        Assert.Throws(Of Csla.Validation.ValidationException)(Sub() OD.DeleteOD("VELVATIX"))
    End Sub

    <Fact>
    Public Sub AGroupIsCreatedClonedAndDeleted()
        Dim group As OG = OG.NewOG("MG")
        group.RoleName = "Maintained group"
        group.PassLen = 7
        group.Save()
        ' MinPassLen reads the group's PassLen back by group id.
        Assert.Equal(7, OG.MinPassLen("MG"))
        OG.GetOG("MG").CloneOG("MG2").Save()
        Assert.Equal("Maintained group", OGInfoList.GetDescription("MG2"))
        ' The range MG2 to MG2 includes both of its bounds, so it exports 1 group.
        Assert.Equal(1, OGInfoList.TransferOut("MG2", "MG2", Path.GetTempFileName))
        Assert.Equal(0, OGInfoList.TransferOut("ZZ", "ZZ", Path.GetTempFileName))
        OG.DeleteOG("MG2")
        Assert.False(OG.Exists("MG2"))
    End Sub

    <Fact>
    Public Sub RoleRightsOverOneRowAreStoredInTwoAndReadBackWhole()
        ' The record has 1001 characters: N, then 958 blanks, then NY at 1-based positions 960 and
        ' 961, then 40 N's. It must read back whole after being stored over two rows.
        Dim record As String = "N" & New String(" "c, 958) & "NY" & New String("N"c, 40)
        Dim rights As OP = OP.NewOP("MR", "***")
        rights.OPDATA = record
        rights.DefaultPermission = "Y"
        rights.DefaultPermission = Nothing
        rights.DefaultPermission = "N"
        rights.Save()
        Assert.Equal(record, OP.GetOP("MR", "***").OPDATA)
        ' Exists and GetBO take the key as the role and the second part joined by a colon, as in
        ' MR:***.
        Assert.True(OP.Exists("MR:***"))
        rights.CloneOP("MR2", "***").Save()
        Assert.Equal(record, OP.GetBO("MR2:***").OPDATA)
        OP.DeleteOP("MR2", "***")
        Assert.False(OP.Exists("MR2:***"))
    End Sub

End Class
