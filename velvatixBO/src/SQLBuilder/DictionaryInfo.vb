Imports Csla
Imports velvatix.Helper
Imports velvatix.UsrMan
Imports System.Xml
Imports System.IO

Namespace SQLBuilder

    ' DictionaryInfo describes main characteristics of the table/view

    <Serializable()> _
    Public Class TableInfo

        Inherits BusinessBase(Of TableInfo)
        Implements IInfo

        Private Const XML_table As String = "table"
        Private Const XML_Description As String = "Description"
        Private Const XML_Module As String = "module"
        Private Const XML_Row As String = "row"

        ''' <summary>
        ''' These are Friend, so other code in this assembly can set them directly without going
        ''' through Fetch.
        ''' </summary>
        Friend _table As String = String.Empty
        Friend _description As String = String.Empty
        Friend _module As String = String.Empty
        Friend _isAddin As Boolean = False
        ''' <summary>
        ''' The access group code and the closed flag both come from the DSDAGInfoList entry for
        ''' this table, and TableInfoList uses them to hide entries.
        ''' </summary>
        Private _dag As String = String.Empty
        Private _isClosed As Boolean

#Region " Properties "

        Public ReadOnly Property Code() As String Implements IInfo.Code
            Get
                Return _table
            End Get
        End Property

        Public ReadOnly Property Description() As String Implements IInfo.Description
            Get
                Return _description
            End Get
        End Property

        Public ReadOnly Property LookUp() As String Implements IInfo.LookUp
            Get
                Return _module
            End Get
        End Property

        Public ReadOnly Property IsAddin() As Boolean Implements IInfo.IsAddin
            Get
                Return _isAddin
            End Get
        End Property

        ''' <summary>
        ''' Clears the shared table-list cache, and through it the DSDAGInfoList cache, so the next
        ''' list request reloads both.
        ''' </summary>
        Public Sub InvalidateCache() Implements IInfo.InvalidateCache
            TableInfoList.InvalidateCache()
        End Sub

        Public ReadOnly Property Dag() As String
            Get
                Return Me._dag
            End Get
        End Property

        Public ReadOnly Property IsClosed() As Boolean
            Get
                Return Me._isClosed
            End Get
        End Property

#End Region

#Region " Standard Config "

        ''' <summary>
        ''' The table code serves as this object's identity value in CSLA.
        ''' </summary>
        Protected Overrides Function GetIdValue() As Object
            Return _table
        End Function

#End Region

#Region "Factory Methods"

        Public Sub New()
        End Sub

#End Region

#Region " Fetch data "

        ''' <summary>
        ''' TableInfoList calls this for each row element; the reader must already be positioned on
        ''' that element so GetAttribute reads that element's attributes.
        ''' </summary>
        Friend Shared Function GetTableInfo(ByVal dr As XmlTextReader) As TableInfo
            Return New TableInfo(dr)
        End Function

        Private Sub New(ByVal dr As XmlTextReader)
            ' Marked as a child because it lives inside TableInfoList, then filled from the
            ' current row element.
            MarkAsChild()
            Fetch(dr)
        End Sub

        Private Sub Fetch(ByVal dr As XmlTextReader)

            Try
                _table = Nz(dr.GetAttribute(XML_table), String.Empty).Trim
                _description = Nz(dr.GetAttribute(XML_Description), String.Empty).Trim
                _description = SatResourceProxy.ResStr(_table)
                _module = Nz(dr.GetAttribute(XML_Module), String.Empty).Trim

                Dim objDSDAGInfo As DSDAGInfo
                ' Looks up the access data by table code; the group and the closed flag decide
                ' whether GetTableInfoList shows this entry.
                objDSDAGInfo = DSDAGInfoList.GetDSDAGInfo(_table)
                _dag = objDSDAGInfo.Dag
                _isClosed = objDSDAGInfo.Close
            Catch ex As Exception
            End Try

            ' MarkOld flags the object as existing data rather than a new record.
            MarkOld()
        End Sub

#End Region

    End Class

    ''' <summary>
    ''' Holds table entries in two layers: one shared full list, loaded once from the embedded
    ''' schema resource plus add-in tables, and a list filtered by access rights that is built on
    ''' each request.
    ''' </summary>
    <Serializable()> _
    Public Class TableInfoList

        Inherits ReadOnlyListBase(Of TableInfoList, TableInfo)

        <Serializable()> _
        Private Class FilterCriteria
        End Class

        Private Const XML_Row As String = "row"

        ''' <summary>
        ''' Resource name of the embedded schema XML that ExecuteFetch reads.
        ''' </summary>
        Private Const _schemaCode As String = "SCHEMALIST"

        Private Sub New()
        End Sub

#Region " Factory methods "

        ''' <summary>
        ''' Shared cache of the unfiltered list; it is Nothing until first use and again after
        ''' InvalidateCache.
        ''' </summary>
        Private Shared _list As TableInfoList

        ''' <summary>
        ''' Builds a new list on every call from the cached full list, skipping closed tables and
        ''' tables whose group fails DAG.CanAccess. The list is made writable for the adds and set
        ''' read-only again before it is returned.
        ''' </summary>
        Public Shared Function GetTableInfoList() As TableInfoList

            Dim lFull As TableInfoList
            lFull = GetTableInfoList_Full()

            Dim lSec As New TableInfoList()
            ' Change events are switched off during the fill so no notification fires for each
            ' added item.
            lSec.RaiseListChangedEvents = False
            lSec.IsReadOnly = False

            For Each x As TableInfo In lFull
                If x.IsClosed OrElse Not DAG.CanAccess(x.Dag) Then Continue For
                lSec.Add(x)
            Next

            lSec.RaiseListChangedEvents = True
            lSec.IsReadOnly = True
            Return lSec

        End Function

        Private Shared Function GetTableInfoList_Full() As TableInfoList

            ' Lazy load: the DataPortal fetch runs only while the cache is empty. Add-in tables
            ' are then appended after the resource rows, which needs the list briefly writable.
            If _list Is Nothing Then
                _list = DataPortal.Fetch(Of TableInfoList)(New FilterCriteria)
                _list.IsReadOnly = False

                For Each x As TableInfo In AddinSchema.GetAllAddinTableInfo()
                    _list.Add(x)
                Next

                _list.IsReadOnly = True
            End If
            Return _list

        End Function
#End Region

        ''' <summary>
        ''' Searches the access-filtered list, so a closed or inaccessible table reports False; on a
        ''' match the entry is also handed back through RetField. With no match the loop ends and
        ''' the function returns its default False.
        ''' </summary>
        Public Shared Function ContainsCode(ByVal id As String, Optional ByRef RetField As TableInfo = Nothing) As Boolean
            For Each x As TableInfo In GetTableInfoList()
                If x.ToString = id Then
                    RetField = x
                    Return True
                End If
            Next
        End Function

        ''' <summary>
        ''' The signature fits a CSLA validation rule. It reads the property named in e.PropertyName
        ''' from Target by late binding, and on failure writes a localized no-such-item message into
        ''' e.Description.
        ''' </summary>
        Public Shared Function ContainsCode(ByVal Target As Object, ByVal e As Csla.Validation.RuleArgs) As Boolean
            Dim s As String = CStr(CallByName(Target, e.PropertyName, CallType.Get))
            If ContainsCode(s) Then
                Return True
            Else
                e.Description = String.Format(SatResourceProxy.ResStr("NOSUCHITEM"), SatResourceProxy.ResStr("DataSource"), s)
                Return False
            End If
        End Function

        ''' <summary>
        ''' Clears both caches together so table data and access data are reloaded in step.
        ''' </summary>
        Public Shared Sub InvalidateCache()
            _list = Nothing
            DSDAGInfoList.InvalidateCache()
        End Sub

        ''' <summary>
        ''' RunLocal makes the data portal run this fetch in the caller's process.
        ''' </summary>
        <RunLocal()> _
        Private Overloads Sub DataPortal_Fetch(ByVal criteria As FilterCriteria)
            RaiseListChangedEvents = False
            IsReadOnly = False
            ExecuteFetch(criteria)
            IsReadOnly = True
            RaiseListChangedEvents = True
        End Sub

        Private Sub ExecuteFetch(ByVal criteria As FilterCriteria)

            Try
                ' The resource is read as a string and parsed as XML, and each element named row
                ' becomes one TableInfo.
                Using sr As New StringReader(My.Resources.Resources.ResourceManager.GetObject(_schemaCode.ToUpper))
                    Using dr As New XmlTextReader(sr)
                        ' With no resolver, the reader fetches no external DTDs or entities.
                        dr.XmlResolver = Nothing
                        Do While dr.Read
                            If dr.NodeType = XmlNodeType.Element And dr.Name = XML_Row Then
                                Add(TableInfo.GetTableInfo(dr))
                            End If
                        Loop
                    End Using
                End Using

            Catch ex As Exception
                ' Any failure, including a missing resource or malformed XML, surfaces as an
                ' IOException that names the schema.
                Throw New IOException("Can not read schema " & _schemaCode.ToUpper)
            End Try

        End Sub

    End Class

End Namespace
