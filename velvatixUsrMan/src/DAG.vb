' Builds a cached map from DAG id to an allow flag for the current user's role. GetDAG refetches
' it when the cache is empty or the client context's "DTB" changes. The fetch turns "E" rows into
' exclusions and "I" rows into inclusions. CanAccess combines the map with DAInfoList.
Imports Csla
Imports Csla.Data
Imports velvatix.Helper
Imports velvatix.Helper.Context

<Serializable()> _
Public Class DAG
  Inherits NameValueListBase(Of String, Boolean)

#Region "Business Methods"

  Dim _myGroup As String = String.Empty
  ''' <summary>
  ''' Runs once per fetched instance, so the role is read once and used by both passes of
  ''' DataPortal_Fetch.
  ''' </summary>
  Private Sub New()
    _DTB = CStr(Csla.ApplicationContext.ClientContext("DTB"))
    _myGroup = OD.GetOD(velvatixContext.CurrentUserCode).RoleId
  End Sub

#End Region

#Region "Shared Methods"

  Shared _DTB As String = String.Empty

  Public Shared Function GetDAG() As DAG
    Dim ret As DAG = CType(ApplicationContext.ClientContext("_DAG_"), DAG)
    ' The shared _DTB holds the last "DTB" seen, so changing that context value discards the
    ' cached map.
    If ret Is Nothing OrElse _DTB <> ApplicationContext.ClientContext("DTB") Then
      _DTB = CStr(ApplicationContext.ClientContext("DTB"))
      ret = DataPortal.Fetch(Of DAG)(New Criteria(GetType(DAG)))
      ApplicationContext.ClientContext("_DAG_") = ret
    End If

    Return ret

  End Function
  Public Shared Function GetMyDAGAsParameters() As String
    Dim dags As DAG = GetDAG()
    ' Example: A→True, B→False and C→True give "<<A|C|!"; with nothing allowed the result is
    ' "<<!".
    Dim allowed = (From itm In dags Where (itm.Value) Select itm.Key).ToList
    allowed.Add("!")

    Return "<<" + String.Join("|", allowed.ToArray)
  End Function
  Public Shared Function CanAccess(ByVal DAGId As String) As Boolean
    If String.IsNullOrEmpty(DAGId) OrElse String.IsNullOrEmpty(DAGId.Trim) Then Return True
    If velvatixContext.CurrentUserCode() = "VELVATIX" Then Return True
    ' Ids not in DAInfoList are allowed. A listed id with no map entry is denied, for example an
    ' "I" group that names only other roles.
    If DAInfoList.ContainsCode(DAGId.Trim) Then ''this DAG exists in DAList
      If GetDAG.ContainsKey(DAGId.Trim) Then Return GetDAG.Value(DAGId.Trim)
      Return False
    End If
    Return True
  End Function
  Public Shared Sub InvalidateCache()
    ApplicationContext.ClientContext("_DAG_") =Nothing
  End Sub

#End Region

#Region "Data Access"

  Protected Overrides Sub DataPortal_Fetch(ByVal criteria As Object)

    RaiseListChangedEvents = False
    Using cn As New SqlClient.SqlConnection(Database.PhoebusConnection)
      cn.Open()
      BuildDagList(cn)
      IsReadOnly = False

      ''EXCLUDED
      Dim excluded = From row As velvatix.UsrMan.DAG.DAGItem In _dagList _
         Where row._ei = "E" _
         Group By row._dagId Into gr = Group

      ' Example: "X" has E rows for R1 and R2; a user in R1 gets X→False, a user in R3 gets
      ' X→True.
      For Each grp In excluded
        Dim found As Boolean = False
        For Each entry In grp.gr
          If entry._roleId = _myGroup Then
            found = True : Exit For
          End If
        Next
        Me.Add(New NameValuePair(grp._dagId, Not found))
      Next

      ''INCLUDED
      Dim included = From row As velvatix.UsrMan.DAG.DAGItem In _dagList _
  Where row._roleId.Equals(_myGroup) AndAlso row._ei = "I"
      For Each entry In included
        ' Keeps a value already set by the E pass; other roles get no key for an "I" group.
        If Not ContainsKey(entry._dagId) Then
          Add(New NameValuePair(entry._dagId, True))
        End If
      Next

      IsReadOnly = True
    End Using

    RaiseListChangedEvents = True
  End Sub
  Public Class DAGItem
    Public _dagId As String = String.Empty
    Public _roleId As String = String.Empty
    Public _ei As String = String.Empty
  End Class
  Private _dagList As List(Of DAGItem)
  Private Sub BuildDagList(ByVal cn As SqlClient.SqlConnection)

    Using Cmd As SqlClient.SqlCommand = cn.CreateCommand
      Cmd.CommandType = CommandType.Text
      Cmd.CommandText = <Script>
                          SELECT T1.*, T2.EI FROM  velvatix_DAOG T1 LEFT OUTER JOIN velvatix_DA T2 ON T1.DAG_ID = T2.DAG_ID
                        </Script>.Value
      Using dr As New SafeDataReader(Cmd.ExecuteReader)

        _dagList = New List(Of DAGItem)
        While dr.Read
          Dim _dagId As String = dr.GetString("DAG_ID").Trim
          ' SafeDataReader returns an empty string when the left join finds no EI, so such rows
          ' fall into neither pass.
          Dim _ei As String = dr.GetString("EI").Trim
          Dim _roleId As String = dr.GetString("ROLE_ID").Trim
          _dagList.Add(New DAGItem With {._dagId = _dagId, ._roleId = _roleId, ._ei = _ei})
        End While
      End Using
    End Using


  End Sub

#End Region


End Class
