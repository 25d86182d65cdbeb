' Holds the field layout of a fixed-width record type, loaded once per type argument T from the
' schema XML whose code is derived from T. Callers ask for a field's 1-based start, length or SQL
' type by id, or read and write that field's slice of a record string through GetSubData and
' SetSubData. Each lookup goes through ContainsField, which matches ids without regard to case and
' surrounding spaces, and throws when the schema lacks the field.
Imports System.Xml.Linq
Imports System.Collections.ObjectModel

Imports System.Runtime.InteropServices.Marshal
Imports velvatix.Helper
Imports System.Linq

<System.Serializable()> _
Friend Class ClassSchema(Of T)
    Public Shared _fieldList As ReadOnlyCollection(Of ClassField)
    Private Shared _resourceCode As String = String.Empty
    ''' <summary>
    ''' Runs once per closed type ClassSchema(Of T); on any failure the error is logged and the list
    ''' is left empty, so each later lookup for that T throws the missing-field exception instead of
    ''' the type initializer failing.
    ''' </summary>
    Shared Sub New()
        Try
            _resourceCode = GetType(T).ToClassSchemaName
            _fieldList = Fetch()
        Catch ex As Exception
            TextLogger.Log(ex)
            _fieldList = New ReadOnlyCollection(Of ClassField)(New List(Of ClassField))
        End Try
    End Sub


    ''' <summary>
    ''' Return Start index (index started from 1 instead of 0)
    ''' </summary>
    Public Shared Function FieldStart(ByVal FieldId As String) As Integer
        Dim RetField As ClassField = Nothing
        If Not ContainsField(FieldId, RetField) Then Throw New System.Exception(String.Format("Schema {0} does not contain required field {1}", _resourceCode, FieldId))
        Return RetField.Start
    End Function

    Public Shared Function FieldLen(ByVal Field As String) As Integer
        Dim RetField As ClassField = Nothing
        If Not ContainsField(Field, RetField) Then Throw New System.Exception(String.Format("Schema {0} does not contain required field {1}", _resourceCode, Field))
        Return RetField.Len
    End Function

    Public Shared Function FieldType(ByVal Field As String) As String
        Dim RetField As ClassField = Nothing
        If Not ContainsField(Field, RetField) Then Throw New System.Exception(String.Format("Schema {0} does not contain required field {1}", _resourceCode, Field))
        Return RetField.FType
    End Function

    ''' <summary>
    ''' Start is 1-based, hence start - 1, and the slice is clipped at the end of the data: with
    ''' start 5 and len 3, "ABCDEFG" gives "EFG", "ABCDEF" gives "EF", and "ABCD" gives an empty
    ''' string.
    ''' </summary>
    Public Shared Function GetSubData(ByVal fieldId As String, ByVal _data As String) As String
        Dim start As Integer = FieldStart(fieldId)
        Dim [len] As Integer = FieldLen(fieldId)
        If _data.Length < (start) Then Return String.Empty
        Return _data.Substring(start - 1, Math.Min([len], _data.Length - start + 1))
    End Function

    Public Shared Sub SetSubData(ByVal fieldId As String, ByVal subdata As String, ByRef _data As String)
        Dim start As Integer = FieldStart(fieldId)
        Dim [len] As Integer = FieldLen(fieldId)
        ' Passes a space as the fill character along with the field's 1-based start and length;
        ' _data is ByRef so the caller's string receives the result.
        StrUtilities.Fill(_data, start, [len], subdata, " "c)

    End Sub

#Region "Private"
    Private Shared Function ContainsField(ByVal id As String, Optional ByRef RetField As ClassField = Nothing) As Boolean
        ' Ids are compared upper-cased and trimmed on both sides; with duplicate ids the first
        ' field in schema order wins.
        Dim enumQuery As IEnumerable(Of ClassField) = From cf In _fieldList Where cf.FieldID.ToUpper.Trim = id.ToUpper.Trim
        If enumQuery.Count > 0 Then
            RetField = enumQuery.First
            Return True
        End If
        Return False
    End Function

    Private Shared Function Fetch() As ReadOnlyCollection(Of ClassField)
        Dim list As New List(Of ClassField)
        ' Load from XML
        Dim schemaElement As XElement = SchemaProvider.GetSchemaByCode(_resourceCode)
        ' Takes every descendant element named field with no namespace, at any depth, in document
        ' order.
        Dim classElements As IEnumerable(Of ClassField) = From cf In schemaElement.Descendants(XName.Get("field", "")) Select New ClassField(cf)
        list = classElements.ToList
        Return New ReadOnlyCollection(Of ClassField)(list)
    End Function
#End Region

End Class
