Imports velvatix.UsrMan

''' <summary>
''' A role's rights record: the default flag in column 1, then the flag of dictionary position p
''' in column p + 2.
''' </summary>
Public Class RoleRightsLayoutTests

    <Fact>
    Public Sub EachFlagIsReadFromItsDictionaryPosition()
        Dim op As OP = DirectCast(OP.BlankOP(), OP)
        Dim create As Integer = OPDictionary.Position("VELVATIX.USRMAN.OD.CREATE")
        Dim delete As Integer = OPDictionary.Position("VELVATIX.USRMAN.OD.DELETE")
        ' The record is "Y" plus 80 spaces, 81 characters in all. Dictionary position p sits at
        ' zero-based index p + 1, so writing create + 1 and delete + 1 sets exactly those two
        ' flags.
        Dim record As Char() = ("Y" & New String(" "c, 80)).ToCharArray
        record(create + 1) = "Y"c
        record(delete + 1) = "N"c
        op.OPDATA = New String(record)
        Assert.Equal("Y", op.OPDList.Single(Function(d) d.Pos = create).Permission)
        Assert.Equal("N", op.OPDList.Single(Function(d) d.Pos = delete).Permission)
        ' The position after create reads its own column, which the test expects to still hold the
        ' blank from the filler.
        Assert.Equal(" ", op.OPDList.Single(Function(d) d.Pos = create + 1).Permission)
    End Sub

    <Fact>
    Public Sub PositionsBeyondTheRecordStayBlank()
        Dim op As OP = DirectCast(OP.BlankOP(), OP)
        ' Three characters cover the default (N) and positions 0 and 1. The test expects every
        ' position whose column lies past the end of the text to read as a space rather than fail.
        op.OPDATA = "NYY"
        Assert.Equal("Y", op.OPDList.Single(Function(d) d.Pos = 1).Permission)
        Assert.True(op.OPDList.Where(Function(d) d.Pos > 2).All(Function(d) d.Permission = " "))
    End Sub

    <Fact>
    Public Sub TheFilterSplitsModulesFunctionsAndActions()
        Dim op As OP = DirectCast(OP.BlankOP(), OP)
        op.OPDATA = "N"
        ' The three flags select modules, functions and actions. The test expects velvatix.UsrMan
        ' among modules, the deeper velvatix.UsrMan.OD not among them, and all three flags
        ' together to return the whole list.
        Dim modules = op.GetOPDList_Filtered(True, False, False)
        Dim actions = op.GetOPDList_Filtered(False, False, True)
        Assert.Contains(modules, Function(d) d.Id = "velvatix.UsrMan")
        Assert.DoesNotContain(modules, Function(d) d.Id = "velvatix.UsrMan.OD")
        Assert.Contains(actions, Function(d) d.Id = "velvatix.UsrMan.OD.Create")
        Assert.Equal(op.OPDList.Count, op.GetOPDList_Filtered(True, True, True).Count)
    End Sub

End Class
