Imports System.ComponentModel
Imports Csla
Imports System.Data.SqlClient
Imports velvatix.Helper
Imports Csla.Data
Imports Csla.Validation

''' <summary>
''' A data-access group: its id, name, type (E excludes the listed roles, I admits only them)
''' and the roles assigned to it (DAOGs).
''' </summary>
<Serializable()> _
Public Class DA
    Inherits BusinessBase(Of DA)
    Implements velvatix.Helper.IGenPartObject

#Region " Business Methods "

    ''' <summary>
    ''' Identity of the group: it is the key for every stored procedure and the value returned by
    ''' GetIdValue. Only DataPortal_Create, DataPortal_Fetch and CloneDA set it.
    ''' </summary>
    Private _dagId As String = String.Empty
    Private _name As String = String.Empty
    ''' <summary>
    ''' Starts as "E", which already meets the ^[EI]$ rule, so a fresh group does not fail on this
    ''' field.
    ''' </summary>
    Private _ei As String = "E"
    ''' <summary>
    ''' Child list of role assignments, empty for a new group and replaced as a whole when the group
    ''' is fetched.
    ''' </summary>
    Private _roles As DAOGs = DAOGs.NewDAOGs()

    <DataObjectField(True, False)> _
    Public ReadOnly Property DagId() As String
        Get
            ' Passing True makes Csla throw instead of returning False when the current user may
            ' not read the property.
            CanReadProperty("DagId", True)
            Return _dagId
        End Get
    End Property

    Public Property Name() As String
        Get
            CanReadProperty("Name", True)
            Return _name
        End Get
        Set(ByVal value As String)
            CanWriteProperty("Name", True)
            ' Nothing becomes an empty string, so the Equals call below never runs on a null and
            ' StringRequired sees an empty value.
            If value Is Nothing Then value = String.Empty
            ' Only a real change calls PropertyHasChanged, which marks the object dirty and reruns
            ' this property's rules. Writing the same value again leaves IsDirty as it was.
            If Not _name.Equals(value) Then
                _name = value
                PropertyHasChanged("Name")
            End If
        End Set
    End Property

    Public Property EI() As String
        Get
            CanReadProperty("EI", True)
            Return _ei
        End Get
        Set(ByVal value As String)
            CanWriteProperty("EI", True)
            ' Any other value is still stored but breaks the RegExMatch rule. For example, "e"
            ' fails because the pattern is matched case by case.
            If value Is Nothing Then value = String.Empty
            If Not _ei.Equals(value) Then
                _ei = value
                PropertyHasChanged("EI")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Returns the live child list, so edits made through it count toward this object's IsDirty and
    ''' IsValid.
    ''' </summary>
    Public ReadOnly Property Roles() As DAOGs
        Get
            Return _roles
        End Get
    End Property

    ''' <summary>
    ''' Adds the role to the group; a role already there is not added twice.
    ''' </summary>
    Public Sub AssignRole(ByVal roleId As String)
        If Not _roles.Any(Function(r) r.RoleId = roleId) Then _roles.Add(DAOG.NewDAOG(roleId))
    End Sub

    Public Sub RemoveRole(ByVal roleId As String)
        ' Only the first match is removed. Csla moves a removed child that is not new into
        ' DeletedList, so DAOGs.Update deletes its row on the next save.
        Dim role As DAOG = _roles.FirstOrDefault(Function(r) r.RoleId = roleId)
        If role IsNot Nothing Then _roles.Remove(role)
    End Sub

    ''' <summary>
    ''' The group is valid only when its own rules pass and every role in the list is valid.
    ''' </summary>
    Public Overrides ReadOnly Property IsValid() As Boolean
        Get
            Return MyBase.IsValid AndAlso _roles.IsValid
        End Get
    End Property

    ''' <summary>
    ''' Including the roles lets a change made only to roles pass Save's NOTDIRTY check and reach
    ''' DataPortal_Update.
    ''' </summary>
    Public Overrides ReadOnly Property IsDirty() As Boolean
        Get
            Return MyBase.IsDirty OrElse _roles.IsDirty
        End Get
    End Property

    ''' <summary>
    ''' Csla uses this value to compare business objects, so two groups with the same id count as
    ''' equal.
    ''' </summary>
    Protected Overrides Function GetIdValue() As Object
        Return _dagId
    End Function

#End Region

#Region " Validation Rules "

    ''' <summary>
    ''' DagId is required even though it is read-only, because its value comes from the factory
    ''' criteria. NewDA("") therefore returns an object that is not savable.
    ''' </summary>
    Protected Overrides Sub AddBusinessRules()
        ValidationRules.AddRule(AddressOf CommonRules.StringRequired, "DagId")
        ValidationRules.AddRule(AddressOf CommonRules.StringRequired, "Name")
        ' The pattern allows exactly one character, E or I.
        ValidationRules.AddRule(AddressOf CommonRules.RegExMatch, New CommonRules.RegExRuleArgs("EI", "^[EI]$"))
        MyBase.AddBusinessRules()
    End Sub

#End Region

#Region " Factory Methods "

    ''' <summary>
    ''' DataPortal_Create runs locally and only sets the id and checks rules; no database call is
    ''' made.
    ''' </summary>
    Public Shared Function NewDA(ByVal dagId As String) As DA
        Return DataPortal.Create(Of DA)(New Criteria(dagId))
    End Function

    ''' <summary>
    ''' For an id with no row, the fields keep their defaults and _dagId stays empty, so the result
    ''' fails the DagId rule.
    ''' </summary>
    Public Shared Function GetDA(ByVal dagId As String) As DA
        Return DataPortal.Fetch(Of DA)(New Criteria(dagId))
    End Function

    Public Shared Function GetBO(ByVal dagId As String) As DA
        Return GetDA(dagId)
    End Function

    ''' <summary>
    ''' Deletes by id without loading the object, then clears both caches so later lookups reload
    ''' and no longer list the group.
    ''' </summary>
    Public Shared Sub DeleteDA(ByVal dagId As String)
        DataPortal.Delete(New Criteria(dagId))
        DAInfoList.InvalidateCache()
        DAG.InvalidateCache()
    End Sub

    ''' <summary>
    ''' Answers from the cached DAInfoList, so it reflects the database as it was when the list was
    ''' last loaded.
    ''' </summary>
    Public Shared Function Exists(ByVal dagId As String) As Boolean
        Return DAInfoList.ContainsCode(dagId)
    End Function

    ''' <summary>
    ''' A clean object is refused. Otherwise the caches are cleared before the save runs, so the
    ''' next read of either list reloads from the database.
    ''' </summary>
    Public Overrides Function Save() As DA
        If Not IsDirty Then Throw New Validation.ValidationException(SatResourceProxy.ResStr("NOTDIRTY"))
        If Not IsSavable Then ExceptionThower.Invalid(SatResourceProxy.ResStr("DA"))
        DAInfoList.InvalidateCache()
        DAG.InvalidateCache()
        Return MyBase.Save()
    End Function

    ''' <summary>
    ''' Copies the group and its roles under a new id; the copy is saved as a new group.
    ''' </summary>
    Public Function CloneDA(ByVal dagId As String) As DA
        ' Csla's Clone makes a deep serialized copy, so the cloned role list is separate from this
        ' object's list.
        Dim cloned As DA = MyBase.Clone
        cloned._dagId = dagId
        ' Marking the copy new makes its save go through DataPortal_Insert rather than updating
        ' the source group.
        cloned.MarkNew()
        For Each role As DAOG In cloned._roles
            ' Each copied role is also marked new, so DAOGs.Update inserts it under the new id
            ' instead of updating the source group's rows.
            role.SetAsNew()
        Next
        ' Rules rerun because the id changed; an empty new id fails StringRequired.
        cloned.ValidationRules.CheckRules()
        Return cloned
    End Function

    ''' <summary>
    ''' The private constructor means instances come only from the factory methods, which the data
    ''' portal builds by reflection.
    ''' </summary>
    Private Sub New()
        ' require use of factory methods
    End Sub

#End Region

#Region " Data Access "

    ''' <summary>
    ''' RunLocal keeps creation on the client, since it needs no database.
    ''' </summary>
    <RunLocal()> _
    Private Overloads Sub DataPortal_Create(ByVal criteria As Criteria)
        _dagId = criteria.DagId
        ValidationRules.CheckRules()
    End Sub

    ''' <summary>
    ''' velvatix_DA_Select returns the group's row, then its roles.
    ''' </summary>
    Private Overloads Sub DataPortal_Fetch(ByVal criteria As Criteria)
        Using cn As New SqlConnection(Database.PhoebusConnection)
            cn.Open()
            Using cm As SqlCommand = cn.CreateCommand
                cm.CommandType = CommandType.StoredProcedure
                cm.CommandText = "velvatix_DA_Select"
                ' A Nothing id is sent as an empty string, because a parameter whose value is
                ' Nothing is not sent at all.
                cm.Parameters.AddWithValue("@DAG_ID", If(criteria.DagId, String.Empty))
                Using dr As New SafeDataReader(cm.ExecuteReader)
                    ' When there is no row, the fields keep their defaults, but the roles result
                    ' set is still read below.
                    If dr.Read Then
                        ' Values are trimmed, so any trailing spaces stored in the columns do not
                        ' reach the object or its comparisons.
                        _dagId = dr.GetString("DAG_ID").Trim
                        _name = dr.GetString("NAME").Trim
                        _ei = dr.GetString("EI").Trim
                    End If
                    ' Moves to the second result set, which GetDAOGs reads to its end.
                    dr.NextResult()
                    _roles = DAOGs.GetDAOGs(dr)
                End Using
            End Using
        End Using
        ' The fields were set directly, bypassing the property setters, so rules are checked here
        ' instead.
        ValidationRules.CheckRules()
    End Sub

    ''' <summary>
    ''' Insert and update share the InsertUpdate procedure, so a new group takes the same path as an
    ''' existing one.
    ''' </summary>
    Protected Overrides Sub DataPortal_Insert()
        DataPortal_Update()
    End Sub

    ''' <summary>
    ''' Writes the group's row and its roles on one connection.
    ''' </summary>
    Protected Overrides Sub DataPortal_Update()
        Using cn As New SqlConnection(Database.PhoebusConnection)
            cn.Open()
            ' Uses the base IsDirty rather than the override, so the group row is written only
            ' when the group's own fields changed. A change to roles alone skips straight to the
            ' role update.
            If MyBase.IsDirty Then
                Using cm As SqlCommand = cn.CreateCommand
                    cm.CommandType = CommandType.StoredProcedure
                    cm.CommandText = "velvatix_DA_InsertUpdate"
                    cm.Parameters.AddWithValue("@DAG_ID", _dagId)
                    cm.Parameters.AddWithValue("@NAME", _name)
                    cm.Parameters.AddWithValue("@EI", _ei)
                    cm.ExecuteNonQuery()
                End Using
            End If
            ' Roles are written on the same open connection, after the group row, so a new group's
            ' row is stored before its roles.
            _roles.Update(cn, Me)
        End Using
    End Sub

    Protected Overrides Sub DataPortal_DeleteSelf()
        ' Deleting a loaded object reuses the criteria path with the object's own id.
        DataPortal_Delete(New Criteria(_dagId))
    End Sub

    Private Overloads Sub DataPortal_Delete(ByVal criteria As Criteria)
        Using cn As New SqlConnection(Database.PhoebusConnection)
            cn.Open()
            Using cm As SqlCommand = cn.CreateCommand
                cm.CommandType = CommandType.StoredProcedure
                cm.CommandText = "velvatix_DA_Delete"
                cm.Parameters.AddWithValue("@DAG_ID", If(criteria.DagId, String.Empty))
                cm.ExecuteNonQuery()
            End Using
        End Using
    End Sub

#End Region

#Region "For IGenPartObject"

    ''' <summary>
    ''' Returns an unsaved copy under newId; the caller must call Save to store it.
    ''' </summary>
    Public Function CloneBO(ByVal newId As String) As Object Implements velvatix.Helper.IGenPartObject.CloneBO
        Return CloneDA(newId)
    End Function

    Public Function getBO1(ByVal id As String) As Object Implements velvatix.Helper.IGenPartObject.GetBO
        Return GetBO(id)
    End Function

    ''' <summary>
    ''' Offers only the standard reference commands, with nothing specific to groups.
    ''' </summary>
    Public Function myCommands() As String() Implements velvatix.Helper.IGenPartObject.myCommands
        Return velvatix.Helper.Action.StandardReferenceCommands()
    End Function

    Public Function myFullName() As String Implements velvatix.Helper.IGenPartObject.myFullName
        Return Me.GetType.ToString()
    End Function

    Public Function myName() As String Implements velvatix.Helper.IGenPartObject.myName
        Return "DA"
    End Function

    ''' <summary>
    ''' Returns the cached list, which Save and DeleteDA clear.
    ''' </summary>
    Public Function myQueryList() As System.Collections.IList Implements velvatix.Helper.IGenPartObject.myQueryList
        Return DAInfoList.GetDAInfoList()
    End Function

    <Serializable()> _
    Private Class Criteria
        ''' <summary>
        ''' The class is serializable so the criteria can be passed through the data portal.
        ''' </summary>
        Public DagId As String
        Public Sub New(ByVal dagId As String)
            Me.DagId = dagId
        End Sub
    End Class

#End Region

End Class
