Imports velvatix.UsrMan

''' <summary>
''' An action id turned into the position of its flag in a role's rights.
''' </summary>
Public Class OPDictionaryTests

    ''' <summary>
    ''' Reads the expected position straight from the dictionary XML: the pos attribute of the
    ''' single row whose id matches exactly, including case.
    ''' </summary>
    Private Shared Function PosOf(ByVal id As String) As Integer
        Return CInt((From r In XElement.Parse(OPDictionary.Dictionary).Elements("row") Where r.@id = id Select r.@pos).Single)
    End Function

    <Fact>
    Public Sub ACommandHasItsOwnPositionCopyIsCheckedAsCreateAndNavigationAsThePart()
        ' Position ignores case. COPY resolves to Create's position, while an unlisted command
        ' such as Next, or an empty last part, resolves to the OD entry itself.
        Assert.Equal(PosOf("velvatix.UsrMan.OD.Delete"), OPDictionary.Position("VELVATIX.USRMAN.OD.DELETE"))
        Assert.Equal(PosOf("velvatix.UsrMan.OD.Create"), OPDictionary.Position("VELVATIX.USRMAN.OD.COPY"))
        Assert.Equal(PosOf("velvatix.UsrMan.OD"), OPDictionary.Position("VELVATIX.USRMAN.OD.Next"))
        Assert.Equal(PosOf("velvatix.UsrMan.OD"), OPDictionary.Position("VELVATIX.USRMAN.OD."))
    End Sub

    <Fact>
    Public Sub AnUnknownCommandFallsBackToItsFamilyAndAnUnknownRootToZero()
        ' PRINT.ALL adds two unknown levels and falls back to the OG row, while an unknown root
        ' yields 0.
        Assert.Equal(PosOf("velvatix.UsrMan.OG"), OPDictionary.Position("VELVATIX.USRMAN.OG.PRINT.ALL"))
        Assert.Equal(0, OPDictionary.Position("NOSUCH.PART"))
    End Sub

End Class
