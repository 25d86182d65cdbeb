Imports System.Data.SqlClient
Imports Csla
Imports Csla.Data
Imports velvatix.Helper

Namespace DM

    ''' <summary>
    ''' Every document link, in Id order; kept for the process until InvalidateCache.
    ''' </summary>
    <Serializable()> _
    Public Class DOLInfoList
        Inherits ReadOnlyListBase(Of DOLInfoList, DOLInfo)

        ''' <summary>
        ''' Process-wide cache of every link, shared by all callers. DOL.Save and DOL.DeleteDOL
        ''' clear it, as does InvalidateCache.
        ''' </summary>
        Private Shared _list As DOLInfoList

        Public Shared Function GetDOLInfoList() As DOLInfoList
            ' The first call reads the table through the data portal; later calls return that same
            ' instance.
            If _list Is Nothing Then _list = DataPortal.Fetch(Of DOLInfoList)(New FilterCriteria())
            Return _list
        End Function

        Public Shared Sub InvalidateCache()
            _list = Nothing
        End Sub

        Private Sub New()
        End Sub

        <Serializable()> _
        Private Class FilterCriteria
        End Class

        Private Overloads Sub DataPortal_Fetch(ByVal criteria As FilterCriteria)
            RaiseListChangedEvents = False
            IsReadOnly = False
            Using cn As New SqlConnection(Database.LanletecConnection)
                cn.Open()
                Using cm As SqlCommand = cn.CreateCommand
                    ' The LEFT OUTER JOIN keeps links whose document is missing from the register.
                    ' Their TITLE is NULL, which SafeDataReader reads as an empty string, so those
                    ' links list with a blank title rather than dropping out.
                    cm.CommandText = "SELECT L.ID, L.DOC_ID, D.TITLE, L.REFERENCE, L.TRANS_TYPE FROM velvatix_DOL L LEFT OUTER JOIN velvatix_DOC D ON D.DOC_ID = L.DOC_ID ORDER BY L.ID"
                    Using dr As New SafeDataReader(cm.ExecuteReader)
                        While dr.Read
                            ' Codes and texts are trimmed, matching how DOL loads the same
                            ' columns.
                            Add(New DOLInfo(dr.GetInt32("ID"), dr.GetString("DOC_ID").Trim, dr.GetString("TITLE").Trim, dr.GetString("REFERENCE").Trim, dr.GetString("TRANS_TYPE").Trim))
                        End While
                    End Using
                End Using
            End Using
            ' The list is writable only while the rows are added. Afterwards it is read-only again
            ' and change events resume.
            IsReadOnly = True
            RaiseListChangedEvents = True
        End Sub

    End Class

    ''' <summary>
    ''' One document link of the list; its public properties are the columns of the report.
    ''' </summary>
    <Serializable()> _
    Public Class DOLInfo
        Inherits ReadOnlyBase(Of DOLInfo)
        Implements IInfo

        ''' <summary>
        ''' A snapshot of one row taken at fetch time; nothing here changes after construction.
        ''' </summary>
        Private ReadOnly _id As Integer
        Private ReadOnly _docId As String
        Private ReadOnly _title As String
        Private ReadOnly _reference As String
        Private ReadOnly _transType As String

        Friend Sub New(ByVal id As Integer, ByVal docId As String, ByVal title As String, ByVal reference As String, ByVal transType As String)
            _id = id
            _docId = docId
            _title = title
            _reference = reference
            _transType = transType
        End Sub

        Public ReadOnly Property Id() As Integer
            Get
                Return _id
            End Get
        End Property

        Public ReadOnly Property DocId() As String
            Get
                Return _docId
            End Get
        End Property

        ''' <summary>
        ''' The title comes from the join at fetch time, whereas DOL.Title looks the document up in
        ''' the cached register on every call.
        ''' </summary>
        Public ReadOnly Property Title() As String
            Get
                Return _title
            End Get
        End Property

        Public ReadOnly Property Reference() As String
            Get
                Return _reference
            End Get
        End Property

        Public ReadOnly Property TransType() As String
            Get
                Return _transType
            End Get
        End Property

        ''' <summary>
        ''' The IInfo members are private, so they are reached only through the interface and stay
        ''' out of the report's public columns. Code is the Id as text; Id 12 gives "12", the form
        ''' that DOL.GetBO and DOL.Exists parse back.
        ''' </summary>
        Private ReadOnly Property Code() As String Implements IInfo.Code
            Get
                Return _id.ToString
            End Get
        End Property

        Private ReadOnly Property Description() As String Implements IInfo.Description
            Get
                Return _title
            End Get
        End Property

        ''' <summary>
        ''' Here LookUp gives the business reference, whereas DOCInfo.LookUp gives the soft-copy
        ''' path.
        ''' </summary>
        Private ReadOnly Property LookUp() As String Implements IInfo.LookUp
            Get
                Return _reference
            End Get
        End Property

        ''' <summary>
        ''' Clears the shared list for every caller, not just data tied to this item.
        ''' </summary>
        Public Sub InvalidateCache() Implements IInfo.InvalidateCache
            DOLInfoList.InvalidateCache()
        End Sub

        Protected Overrides Function GetIdValue() As Object
            Return _id
        End Function

    End Class

End Namespace
