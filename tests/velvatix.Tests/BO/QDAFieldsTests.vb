Imports velvatix.BO.SQLBuilder

''' <summary>
''' The field list of a query definition, stored as XML.
''' </summary>
Public Class QDAFieldsTests

    <Fact>
    Public Sub TheFieldListSurvivesItsXml()
        ' The node is given with spaces but ToString must give "ORD.QTY", so it comes back
        ' trimmed, and Name is read back as Description.
        Dim fields As New QDAFields
        Dim f As New QDAField("ORD")
        f.Node = " QTY " : f.Name = "Quantity" : f.Type = "N2"
        fields.Add(f)
        Dim back As QDAFields = QDAFields.Parse(fields.BuildXML.ToString)
        Assert.Single(back)
        Assert.Equal("ORD.QTY", back(0).ToString)
        Assert.Equal("Quantity", back(0).Description)
        Assert.Equal("N1", back(0).LookUp)
    End Sub

    <Fact>
    Public Sub AStoredStringTypeComesBackAsTheDefaultType()
        ' A field stored with type "string" is read back with an empty LookUp.
        Dim back As QDAFields = QDAFields.Parse("<VELVATIX_SCHEMA><row table='ORD' node='REF' name='Ref' type='string'/></VELVATIX_SCHEMA>")
        Assert.Equal("", back(0).LookUp)
    End Sub

    <Fact>
    Public Sub BrokenXmlGivesTheFieldsReadAndNoError()
        ' Cut-off XML and Nothing both give an empty list rather than an exception.
        Assert.Empty(QDAFields.Parse("<VELVATIX_SCHEMA><row table='A'"))
        Assert.Empty(QDAFields.Parse(Nothing))
    End Sub

End Class
