' Keeps one shared, lazily loaded list of every DAInfo row. ContainsCode, GetDescription and
' ContainsDAG search that list. TransferOut exports a code range of it to XML. InvalidateCache
' forces a reload on the next call.
Imports Csla
Imports Csla.Data
Imports Csla.Validation
Imports Csla.Data.Sql_Extensions
Imports velvatix.Helper

<Serializable()> _
Public Class DAInfoList
  Inherits ReadOnlyListBase(Of DAInfoList, DAInfo)

#Region "Business Methods"

  Private Shared _list As DAInfoList

#End Region

#Region "Shared Methods"

  Public Shared Function TransferOut(Code_From As String, Code_To As String, FileName As String) As Integer

    Dim _dt As New DataTable(GetType(DA).ToString())

    Dim adp As New ObjectAdapter
    For Each bo As DAInfo In GetDAInfoList
      ' The range is inclusive and compares strings, so "A" to "C" takes "B" and "BZ" but not
      ' "C1".
      If bo.Code >= Code_From And bo.Code <= Code_To Then
        adp.Fill(_dt, DA.GetBO(bo.Code))
      End If
    Next
    ' Drops the CSLA status columns that ObjectAdapter copies with the first filled row.
    If _dt.Columns.Contains("IsNew") Then
      _dt.Columns.Remove("IsNew")
      _dt.Columns.Remove("IsValid")
      _dt.Columns.Remove("IsSavable")
      _dt.Columns.Remove("IsDeleted")
      _dt.Columns.Remove("IsDirty")
      _dt.Columns.Remove("BrokenRulesCollection")
    End If
    _dt.WriteXml(FileName)
    ' The row count is the number of codes in range that were exported.
    Return _dt.Rows.Count


  End Function

  Private Sub New()
  End Sub

  Public Shared Function GetDAInfoList() As DAInfoList
    ' The cache is shared process-wide, so it is kept for every user until InvalidateCache runs.
    If _list Is Nothing Then
      _list = DataPortal.Fetch(Of DAInfoList)(New FilterCriteria())
    End If

    Return _list
  End Function

  Public Shared Sub InvalidateCache()
    _list = Nothing
  End Sub

  Public Shared Function GetDescription(ByVal pDAG As String) As String
    Dim item As DAInfo = Nothing
    If ContainsCode(pDAG, item) Then Return item.Description
    Return String.Empty
  End Function

  Public Shared Function ContainsCode(ByVal Code As String, Optional ByRef RetInfo As DAInfo = Nothing) As Boolean
    For Each item As DAInfo In GetDAInfoList
      ' The match is exact and untrimmed; with no match the loop ends and the function returns
      ' False.
      If item.Code = Code Then
        RetInfo = item
        Return True
      End If
    Next

  End Function
  Public Shared Function ContainsDAG(ByVal Target As Object, ByVal e As Validation.RuleArgs) As Boolean
    ' A validation rule: it reads the named property late-bound, lets empty values pass and
    ' reports unknown ids through the resource text.
    Dim _DagId As String = CallByName(Target, e.PropertyName, CallType.Get)
    If String.IsNullOrEmpty(_DagId) Then Return True

    If ContainsCode(_DagId) Then Return True
    e.Description = String.Format(Helper.SatResourceProxy.ResStr("NOSUCHITEM"), SatResourceProxy.ResStr("DA"), _DagId)
    Return False

  End Function

#End Region

#Region "Data Access"

  <Serializable()> _
  Private Class FilterCriteria
  End Class

  Private Sub DataPortal_Fetch(ByVal criteria As FilterCriteria)

    RaiseListChangedEvents = False
    ' The list stays writable only while the rows are added.
    IsReadOnly = False
    Using cn As New SqlClient.SqlConnection(velvatix.Helper.Database.PhoebusConnection)
      cn.Open()
      ExecuteFetch(cn, criteria)

    End Using

    IsReadOnly = True
    RaiseListChangedEvents = True
  End Sub

  Private Sub ExecuteFetch(ByVal cn As SqlClient.SqlConnection, ByVal criteria As FilterCriteria)

    Using cm As SqlClient.SqlCommand = cn.CreateCommand
      cm.CommandType = CommandType.StoredProcedure
      cm.CommandText = "velvatix_DAs_Select"
      Using dr As New SafeDataReader(cm.ExecuteReader)
        While dr.Read
          Dim info As DAInfo = DAInfo.GetDAInfo(dr)
          Me.Add(info)
        End While
      End Using
    End Using

  End Sub

#End Region


End Class
