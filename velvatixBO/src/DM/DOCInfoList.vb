Imports System.Data.SqlClient
Imports Csla
Imports Csla.Data
Imports velvatix.Helper

Namespace DM

    ''' <summary>
    ''' The document register (velvatix_DOC): each stored document with its title and the path of
    ''' its soft copy. Kept for the process until InvalidateCache.
    ''' </summary>
    <Serializable()> _
    Public Class DOCInfoList
        Inherits ReadOnlyListBase(Of DOCInfoList, DOCInfo)

        ''' <summary>
        ''' Process-wide cache of the whole register, shared by every caller. Rows added to
        ''' velvatix_DOC after the first fetch stay unseen until InvalidateCache clears it.
        ''' </summary>
        Private Shared _list As DOCInfoList

        Public Shared Function GetDOCInfoList() As DOCInfoList
            ' The first call reads the table through the data portal; later calls return that same
            ' instance.
            If _list Is Nothing Then _list = DataPortal.Fetch(Of DOCInfoList)(New FilterCriteria())
            Return _list
        End Function

        Public Shared Sub InvalidateCache()
            _list = Nothing
        End Sub

        Public Shared Function GetDOCInfo(ByVal docId As String) As DOCInfo
            ' Searches the cached list by exact code. It returns Nothing when no document has that
            ' code, and DOL.Title and DOL.GetDocURL turn that into an empty string.
            Return GetDOCInfoList().FirstOrDefault(Function(d) d.Code = docId)
        End Function

        Private Sub New()
        End Sub

        <Serializable()> _
        Private Class FilterCriteria
        End Class

        Private Overloads Sub DataPortal_Fetch(ByVal criteria As FilterCriteria)
            ' The list is read-only to callers. The flag is lifted and change events muted only
            ' while rows are added, and both are restored at the end.
            RaiseListChangedEvents = False
            IsReadOnly = False
            Using cn As New SqlConnection(Database.LanletecConnection)
                cn.Open()
                Using cm As SqlCommand = cn.CreateCommand
                    cm.CommandText = "SELECT DOC_ID, TITLE, SOFT_COPY FROM velvatix_DOC ORDER BY DOC_ID"
                    Using dr As New SafeDataReader(cm.ExecuteReader)
                        While dr.Read
                            ' Codes, titles and paths are trimmed, so padded values still match
                            ' the trimmed DocId that DOL loads and stores.
                            Add(New DOCInfo(dr.GetString("DOC_ID").Trim, dr.GetString("TITLE").Trim, dr.GetString("SOFT_COPY").Trim))
                        End While
                    End Using
                End Using
            End Using
            IsReadOnly = True
            RaiseListChangedEvents = True
        End Sub

    End Class

    <Serializable()> _
    Public Class DOCInfo
        Inherits ReadOnlyBase(Of DOCInfo)
        Implements IInfo

        Private ReadOnly _docId As String
        Private ReadOnly _title As String
        Private ReadOnly _softCopy As String

        Friend Sub New(ByVal docId As String, ByVal title As String, ByVal softCopy As String)
            _docId = docId
            _title = title
            _softCopy = softCopy
        End Sub

        Public ReadOnly Property Code() As String Implements IInfo.Code
            Get
                Return _docId
            End Get
        End Property

        Public ReadOnly Property Description() As String Implements IInfo.Description
            Get
                Return _title
            End Get
        End Property

        ''' <summary>
        ''' The path of the document's soft copy.
        ''' </summary>
        Public ReadOnly Property LookUp() As String Implements IInfo.LookUp
            Get
                Return _softCopy
            End Get
        End Property

        ''' <summary>
        ''' Clears the shared list rather than anything held by this item, so any item clears it for
        ''' every caller.
        ''' </summary>
        Public Sub InvalidateCache() Implements IInfo.InvalidateCache
            DOCInfoList.InvalidateCache()
        End Sub

        Protected Overrides Function GetIdValue() As Object
            Return _docId
        End Function

    End Class

End Namespace
