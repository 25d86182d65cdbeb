' Describes one fixed-width field of a record, built from a single XML field element whose id,
' type, isPK, start, len, required and regex attributes are read once in the constructor and
' exposed as read-only properties. ClassSchema builds one instance per field element and looks
' fields up by FieldID to get the 1-based Start and the Len it uses to cut values out of a record
' string, while FType maps the stored type name to a SQL column type.
Imports System.Xml.Linq
Imports velvatix.Helper
Imports System.Text.RegularExpressions
<System.Serializable()> _
Friend Class ClassField
    Const XML_fID As String = "id"
    Const XML_isPK As String = "isPK"
    Const XML_Type As String = "type"
    Const XML_Start As String = "start"
    Const XML_Len As String = "len"
    Const XML_Required As String = "required"
    Const XML_Regex As String = "regex"
    Const XML_row As String = "field"
    Private _fID As String = String.Empty
    Private _isPK As String = String.Empty
    Private _start As Integer
    Private _len As Integer
    Private _ftype As String = String.Empty
    Private _required As String = String.Empty
    Private _regexPattern As String = String.Empty
    ReadOnly Property FieldID() As String
        Get
            Return _fID
        End Get
    End Property
    ''' <summary>
    ''' True only when the trimmed isPK attribute is "Y" in either case, so "y" also counts; any
    ''' other value gives False.
    ''' </summary>
    ReadOnly Property isPK() As Boolean
        Get
            Return Nz(_isPK, String.Empty).ToUpper = "Y"
        End Get
    End Property
    ''' <summary>
    ''' Turns the id into camel case: each underscore followed by a letter, digit or comma has that
    ''' pair uppercased, then all underscores are removed, so "op_code" becomes "op_Code" and then
    ''' "opCode"; the first character keeps its case.
    ''' </summary>
    ReadOnly Property FieldName() As String
        Get
            Dim ret As String = _fID
            For Each reMatch As Match In System.Text.RegularExpressions.Regex.Matches(ret, "_[A-Z,a-z,0-9]")
                ret = ret.Replace(reMatch.Value, reMatch.Value.ToUpper)
            Next
            Return ret.Replace("_", String.Empty)
        End Get
    End Property
    ReadOnly Property Start() As Integer
        Get
            Return _start
        End Get
    End Property
    ReadOnly Property Len() As Integer
        Get
            Return _len
        End Get
    End Property
    ReadOnly Property FType() As String
        Get
            ' Sized string types take len as their length, so varchar with len 10 gives
            ' "varchar(10)" and dec with len 8 gives "numeric(8)"; the integer, SmartDate and
            ' SmartPeriod names all map to "int", and any other name passes through unchanged.
            Select Case _ftype
                Case "char"
                    Return String.Format("char({0})", _len)
                Case "nchar"
                    Return String.Format("nchar({0})", _len)
                Case "varchar"
                    Return String.Format("varchar({0})", _len)
                Case "nvarchar"
                    Return String.Format("nvarchar({0})", _len)
                Case "Decimal", "dec"
                    Return String.Format("numeric({0})", _len)
                Case "Integer", "int"
                    Return "int"
                Case "SD", "SmartDate"
                    Return "int"
                Case "SP", "SmartPeriod"
                    Return "int"
                Case Else
                    Return _ftype
            End Select
        End Get
    End Property
    ReadOnly Property Required() As Boolean
        Get
            Return Nz(_required, String.Empty).ToUpper = "Y"
        End Get
    End Property
    ReadOnly Property RegexPattern() As String
        Get
            Return _regexPattern
        End Get
    End Property
    Public Sub New(ByVal xmlData As XElement)
        _fID = DNz(xmlData.AttributeValue(XML_fID), String.Empty).Trim
        _ftype = DNz(xmlData.AttributeValue(XML_Type), String.Empty).Trim
        _isPK = DNz(xmlData.AttributeValue(XML_isPK), String.Empty).Trim
        ' Start and len pass "0" as the fallback for an absent attribute; CInt throws on a
        ' non-numeric value, which ends the whole schema load in ClassSchema's shared constructor.
        _start = CInt(DNz(xmlData.AttributeValue(XML_Start), CStr(0)))
        _len = CInt(DNz(xmlData.AttributeValue(XML_Len), CStr(0)))
        _required = DNz(xmlData.AttributeValue(XML_Required), String.Empty).Trim
        _regexPattern = DNz(xmlData.AttributeValue(XML_Regex), String.Empty).Trim
    End Sub

End Class
