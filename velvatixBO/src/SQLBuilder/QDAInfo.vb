Imports System.Data.SqlClient
Imports Csla
Imports Csla.Data
Imports System.Linq
Imports velvatix.Helper
Imports velvatix.UsrMan

Namespace SQLBuilder
    ''' <summary>
    ''' Information record of a query designer schema (read only object).
    ''' </summary>
    <Serializable()> _
    Public Class QDAInfo
        Inherits ReadOnlyBase(Of QDAInfo)
        Implements IComparable, IInfo

#Region " Business Methods "
        ''' <summary>
        ''' Every string field starts as String.Empty and is trimmed when loaded, so a blank column
        ''' and a missing value look the same to callers.
        ''' </summary>
        Private _schemaId As String = String.Empty
        Private _lookUp As String = String.Empty
        Private _descriptn As String = String.Empty
        Private _fieldText As String = String.Empty
        Private _fromText As String = String.Empty
        Private _dag As String = String.Empty
        Private _schemaStatus As String = String.Empty
        Private _updated As Integer
        Private _enterBy As String = String.Empty
        Private _defaultConn As String = String.Empty


        ''' <summary>
        ''' Returns the connection string for a schema's own connection, or String.Empty when no
        ''' record matches TableCode or the matching record has a blank DefaultConn.
        ''' </summary>
        Public Shared Function GetDedicatedConStr(ByVal TableCode As String) As String

            ' An empty record goes into ContainsCode, and DefaultConn is read from schemaInfo
            ' after the call, so a miss leaves it blank and the method returns String.Empty.
            Dim schemaInfo = EmptyQDAInfo()
            If (QDAInfoList.ContainsCode(TableCode, schemaInfo)) AndAlso _
                        (Not String.IsNullOrEmpty(schemaInfo.DefaultConn)) Then
                ' The stored value is only a connection name; CONInfo.Get_Connection turns it into
                ' the string that is returned.
                Return CONInfo.Get_Connection(schemaInfo.DefaultConn)
            End If
            Return String.Empty

        End Function
        ''' <summary>
        ''' Returns a list of Addin joins
        ''' </summary>
        Friend Function GetAddinJoins() As List(Of AddinJoin)
            ' The list is returned even when parsing fails, so callers get an empty or partial
            ' list instead of an exception.
            Dim lst As New List(Of AddinJoin)
            Try
                ' FromText must be well-formed XML, and an empty FromText fails here; for example,
                ' a root holding one row element with fromcode "A" and lookup "B" yields one
                ' AddinJoin if that join is valid.
                Dim doc As XElement = XElement.Parse(Me.FromText)
                Dim Row As XElement
                ' Descendants finds row elements at any depth, but only those with no namespace.
                For Each Row In doc.Descendants(XName.Get("row", ""))
                    Dim singleRow As New AddinJoin
                    ' The @ attribute axis gives Nothing when an attribute is absent, and IsValid
                    ' decides whether such a row is kept.
                    singleRow._fromcode = Row.@fromcode
                    singleRow._lookup = Row.@lookup
                    If singleRow.IsValid Then
                        lst.Add(singleRow)
                    End If
                Next
            Catch ex As Exception
                ' The exception is logged but not rethrown, and rows added before the failure stay
                ' in the list.
                TextLogger.Log("Error when parsing ADD-IN join {0}:{1}", _schemaId, Me.FromText)
            End Try
            Return lst
        End Function

        Public ReadOnly Property SchemaId() As String
            Get
                Return _schemaId
            End Get
        End Property

        Public ReadOnly Property FieldText() As String
            Get
                Return _fieldText
            End Get
        End Property


        Public ReadOnly Property FromText() As String
            Get
                Return _fromText
            End Get
        End Property

        Public ReadOnly Property Dag() As String
            Get
                Return _dag
            End Get
        End Property

        Public ReadOnly Property Live() As Boolean
            Get
                ' Only "Y", in either case, counts as live; a blank or any other status is not
                ' live.
                Return _schemaStatus.Equals("Y", StringComparison.OrdinalIgnoreCase)
            End Get
        End Property

        Public ReadOnly Property Updated() As Integer
            Get
                Return _updated
            End Get
        End Property

        Public ReadOnly Property EnterBy() As String
            Get
                Return _enterBy
            End Get
        End Property

        ''' <summary>
        ''' Returns the id value.
        ''' </summary>
        Protected Overrides Function GetIdValue() As Object
            Return _schemaId
        End Function

        ''' <summary>
        ''' Compares the schema id with the string form of another object.
        ''' </summary>
        ''' <param name="IDObject">The object to compare to.</param>
        Public Function CompareTo(ByVal IDObject As Object) As Integer Implements IComparable.CompareTo
            ' IDObject must not be Nothing, since ToString is called on it directly.
            Dim st As String = IDObject.ToString

            ' The comparison is String.CompareTo, which is culture-sensitive rather than ordinal.
            Return _schemaId.CompareTo(st)
        End Function


        Public ReadOnly Property Code() As String Implements IInfo.Code
            Get
                Return _schemaId
            End Get
        End Property

        Public ReadOnly Property LookUp() As String
            Get
                Return _lookUp
            End Get
        End Property

        Public ReadOnly Property Description() As String Implements IInfo.Description
            Get
                Return _descriptn
            End Get
        End Property

        Public ReadOnly Property DefaultConn() As String
            Get
                Return _defaultConn
            End Get
        End Property

#End Region

        Public Overloads Sub InvalidateCache()
            ' Clears the shared list cache, so it affects every record and not just this one.
            QDAInfoList.InvalidateCache()
        End Sub

        Friend Shared Function GetQDAInfo(ByVal dr As SafeDataReader) As QDAInfo
            ' The reader must already be on a row; this call reads it but never moves it.
            Return New QDAInfo(dr)
        End Function

        ''' <summary>
        ''' Its other fields stay empty, Updated is 0 and Live is false, so it can stand in for a
        ''' schema that was not found.
        ''' </summary>
        Friend Shared Function EmptyQDAInfo(Optional ByVal pSchemaId As String = "") As QDAInfo
            Dim retQDAInfo As New QDAInfo
            With retQDAInfo
                ._schemaId = pSchemaId
            End With
            Return retQDAInfo
        End Function

        Private Sub New(ByVal dr As SafeDataReader)
            ' SafeDataReader returns an empty string for a NULL column, so these Trim calls never
            ' meet Nothing.
            _schemaId = dr.GetString("SCHEMA_ID").Trim
            _lookUp = dr.GetString("LOOK_UP").Trim
            _descriptn = dr.GetString("DESCRIPTN").Trim
            _fieldText = dr.GetString("FIELD_TEXT").Trim
            _fromText = dr.GetString("FROM_TEXT").Trim
            _dag = dr.GetString("DAG").Trim
            _schemaStatus = dr.GetString("SCHEMA_STATUS").Trim
            _updated = dr.GetInt32("UPDATED")
            _enterBy = dr.GetString("ENTER_BY").Trim
            _defaultConn = dr.GetString("DEFAULT_CONN").Trim
        End Sub

        Private Sub New()

        End Sub

    End Class

End Namespace
