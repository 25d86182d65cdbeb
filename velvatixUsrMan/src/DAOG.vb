' Represents one child link between a DAG and a role. It is loaded from a reader row or created
' for a role id. Its parent list saves it through Insert, Update and DeleteSelf, and each call
' runs a stored procedure on the caller's open connection. RoleId is also its identity.
Imports System.ComponentModel
Imports Csla
Imports Csla.Data
Imports velvatix.Helper
Imports Csla.Security

<Serializable()> _
Public Class DAOG
  Inherits BusinessBase(Of DAOG)

#Region "Business Methods"

	''' <summary>
	''' Lets a caller force the next save to take the Insert path.
	''' </summary>
	Friend Sub SetAsNew()
		MarkNew()
	End Sub
  Private _dagId As String = String.Empty
  Public Property DagId As String
    Get
      CanReadProperty("DagId", True)
      Return _dagId
    End Get
    Set(value As String)
      CanWriteProperty("DagId", True)
      If value Is Nothing Then value = String.Empty
      If Not _dagId.Equals(value) Then
        _dagId = value
        PropertyHasChanged("DagId")
      End If
    End Set
  End Property

  Private _roleId As String = String.Empty

  <DataObjectField(True, False)> _
  Public ReadOnly Property RoleId() As String
    Get
      CanReadProperty("RoleId", True)
      Return _roleId
    End Get
  End Property

	''' <summary>
	''' Two links with the same role are treated as equal, whatever their DagId.
	''' </summary>
	Protected Overrides Function GetIdValue() As Object
    Return _roleId
  End Function

  Private _desc As String = String.Empty

  Public ReadOnly Property Description() As String
    Get
      Return _desc
    End Get
  End Property

  Private Sub AddSharedCommonRules()
  End Sub
  Protected Overrides Sub AddBusinessRules()
    AddSharedCommonRules()
    MyBase.AddBusinessRules()

  End Sub

  Protected Overrides Sub AddAuthorizationRules()

  End Sub


#End Region


  Friend Shared Function NewDAOG(ByVal roleId As String) As DAOG
    Return New DAOG(roleId)
  End Function
  Friend Shared Function GetDAOG(ByVal dr As SafeDataReader) As DAOG
    Return New DAOG(dr)
  End Function

  Private Sub New(ByVal roleId As String)
    ' Only the role is set; the DAG id comes from the parent when the link is inserted.
    _roleId = roleId : _desc = OGInfoList.GetDescription(roleId)
    ValidationRules.CheckRules() : MarkAsChild()
  End Sub

  Private Sub New(ByVal dr As SafeDataReader)
    MarkAsChild() : Fetch(dr)

  End Sub
  Private Sub Fetch(ByVal dr As SafeDataReader)
    ' MarkOld runs after loading, so a fetched link is neither new nor dirty until it is edited.
    FetchObject(dr) : MarkOld() : ValidationRules.CheckRules() : FetchChildren(dr)

  End Sub

  Private Overloads Sub FetchObject(ByVal dr As SafeDataReader)
    _dagId = dr.GetString("DAG_ID").Trim
    _roleId = dr.GetString("ROLE_ID").Trim : _desc = dr.GetString("DESCR").Trim

  End Sub

  Private Sub FetchChildren(ByVal dr As SafeDataReader)
  End Sub


  ''' <summary>
  ''' Does nothing for an unchanged link. After the insert it is marked old, so the next save goes
  ''' through Update.
  ''' </summary>
  Friend Sub Insert(ByVal cn As SqlClient.SqlConnection, ByVal parent As DA)
    If Not IsDirty Then Exit Sub

    ExecuteInsert(cn, parent)

    MarkOld()
    UpdateChildren(cn)
  End Sub
  Private Sub ExecuteInsert(ByVal cn As SqlClient.SqlConnection, ByVal parent As DA)
    Using cm As SqlClient.SqlCommand = cn.CreateCommand

      cm.CommandType = CommandType.StoredProcedure
      cm.CommandText = "velvatix_DAOG_InsertUpdate"
      AddInsertParameters(cm, parent) : cm.ExecuteNonQuery()
    End Using
  End Sub
  Private Overloads Sub AddInsertParameters(ByVal cm As SqlClient.SqlCommand, parent as DA)
    ' Uses the parent's id, not _dagId, so new links need no DagId of their own.
    cm.Parameters.AddWithValue("@DAG_ID", parent.DagId)
    cm.Parameters.AddWithValue("@ROLE_ID", _roleId)
  End Sub
  Friend Sub Update(ByVal cn As SqlClient.SqlConnection, ByVal parent As DA)
    If Not IsDirty Then Exit Sub

    If MyBase.IsDirty Then
      ExecuteUpdate(cn, parent) : MarkOld()
    End If
    UpdateChildren(cn)
  End Sub

  Private Sub ExecuteUpdate(ByVal cn As SqlClient.SqlConnection, ByVal parent As DA)
    Using cm As SqlClient.SqlCommand = cn.CreateCommand
      cm.CommandType = CommandType.StoredProcedure
      cm.CommandText = "velvatix_DAOG_InsertUpdate" : AddUpdateParameters(cm, parent)
      cm.ExecuteNonQuery()
    End Using

  End Sub
  Private Overloads Sub AddUpdateParameters(ByVal cm As SqlClient.SqlCommand, parent as DA)
    ' Unlike the insert, this sends this link's own _dagId to the same procedure.
    cm.Parameters.AddWithValue("@DAG_ID", _dagId)
    cm.Parameters.AddWithValue("@ROLE_ID", _roleId)
  End Sub
  Private Sub UpdateChildren(ByVal cn As SqlClient.SqlConnection)

  End Sub
  Friend Sub DeleteSelf(ByVal cn As SqlClient.SqlConnection)

    ' A link that was never saved has no row, so it is only skipped. After the delete it is marked
    ' new.
    If Not IsDirty Then Exit Sub
    If IsNew Then Return

    ExecuteDelete(cn) : MarkNew()
  End Sub

  Private Sub ExecuteDelete(ByVal cn As SqlClient.SqlConnection)
    Using cm As SqlClient.SqlCommand = cn.CreateCommand
      cm.CommandType = CommandType.StoredProcedure
      cm.CommandText = "velvatix_DAOG_Delete"

      cm.Parameters.AddWithValue("@ROLE_ID", _roleId)
      cm.Parameters.AddWithValue("@DAG_ID", _dagId)
      cm.ExecuteNonQuery()

    End Using
  End Sub


End Class
