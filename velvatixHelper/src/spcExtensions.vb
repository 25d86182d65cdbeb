Imports System.Runtime.CompilerServices
Imports System.Text.RegularExpressions

''' <summary>
''' Extension methods on strings, types and XML that the business objects share.
''' </summary>
Public Module spcExtensions

    <Extension()>
    Public Function MatchesRegExp(ByVal value As String, ByVal pattern As String, ByVal ignoreCase As Boolean) As Boolean
        Return Regex.IsMatch(If(value, String.Empty), pattern, If(ignoreCase, RegexOptions.IgnoreCase, RegexOptions.None))
    End Function

    ''' <summary>
    ''' True when the id has a parent: "A.B" has "A".
    ''' </summary>
    <Extension()>
    Public Function hasFamily(ByVal id As String) As Boolean
        Return Not String.IsNullOrEmpty(id) AndAlso id.LastIndexOf("."c) > 0
    End Function

    ''' <summary>
    ''' The id without its last segment: "A.B.C" gives "A.B".
    ''' </summary>
    <Extension()>
    Public Function Family(ByVal id As String) As String
        If Not hasFamily(id) Then Return String.Empty
        Return id.Substring(0, id.LastIndexOf("."c))
    End Function

    ''' <summary>
    ''' The last segment of the id: "velvatix.UsrMan.OD" gives "OD".
    ''' </summary>
    <Extension()>
    Public Function Leaf(ByVal id As String) As String
        If id Is Nothing Then Return String.Empty
        Return id.Substring(id.LastIndexOf("."c) + 1)
    End Function

    ''' <summary>
    ''' The upper-cased name of a class's fixed-width layout: OD gives "SCHEMAOD".
    ''' </summary>
    <Extension()>
    Public Function ToClassSchemaName(ByVal t As Type) As String
        Return ("Schema" & t.Name).ToUpperInvariant
    End Function

    ''' <summary>
    ''' The attribute's value, or Nothing when the element has no such attribute.
    ''' </summary>
    <Extension()>
    Public Function AttributeValue(ByVal element As XElement, ByVal name As String) As String
        Dim a As XAttribute = element.Attribute(name)
        Return If(a Is Nothing, Nothing, a.Value)
    End Function

    ''' <summary>
    ''' The number in the text, or 0 when the text is empty or not a number.
    ''' </summary>
    <Extension()>
    Public Function ToInteger(ByVal value As String) As Integer
        Dim result As Integer
        Integer.TryParse(If(value, String.Empty).Trim, result)
        Return result
    End Function

    <Extension()>
    Public Function ToInteger(ByVal value As Integer) As Integer
        Return value
    End Function

    ''' <summary>
    ''' The ledger's date text, yyyyMMdd.
    ''' </summary>
    <Extension()>
    Public Function ToSunDate(ByVal d As Date) As String
        Return d.ToString("yyyyMMdd", Globalization.CultureInfo.InvariantCulture)
    End Function

    ''' <summary>
    ''' The field a control stands for: its name without the control type at its end, so
    ''' "EmpDesc0Label" and "EmpDesc0KryptonTextBox" give "EmpDesc0".
    ''' </summary>
    <Extension()>
    Public Function RemoveSuffixOfControl(ByVal name As String) As String
        Return Regex.Replace(If(name, String.Empty), "(Krypton)?(Label|TextBox|LinkLabel|Link|ComboBox|CheckBox|Button|DateTimePicker)[0-9]*$", String.Empty)
    End Function

    ''' <summary>
    ''' The object that a BinaryFormatter wrote, from its Base64 text.
    ''' </summary>
    <Extension()>
    Public Function Base64DeSerializer(ByVal data As String) As Object
        Using stream As New IO.MemoryStream(Convert.FromBase64String(data))
            Return New Runtime.Serialization.Formatters.Binary.BinaryFormatter().Deserialize(stream)
        End Using
    End Function

End Module
