' Editable business object for one role group, stored as an SSINSTAL row with table tag 'POG' and
' the role id as INS_KEY. Every other field is packed into the SUN_DATA text. FetchObject unpacks
' that text into typed fields through ClassSchema(Of OG), and AddInsertParameters packs them back
' on insert or update, so both must use the same subfield names. Factory methods go through the
' CSLA DataPortal to the DataPortal_ methods, and Save clears the OGInfoList cache before writing.
' MinPassLen reads a group's password length and falls back to the global password policy when
' that length is zero.
Imports System.ComponentModel
Imports Csla
Imports System.Data.SqlClient
Imports velvatix.Helper
Imports velvatix.Helper.Action
Imports Csla.Data
Imports Csla.Validation

''' <summary>
''' Summary description for OG.
''' </summary>
''' <remarks>
''' </remarks>
<Serializable()> _
Public Class OG
    Inherits BusinessBase(Of OG)
    Implements velvatix.Helper.IGenPartObject

#Region " Business Methods "

    'resource
    Friend Const RES_SchemaOG As String = "schemaOG"
    ''' <summary>
    ''' Table tag sent by AddInsertParameters. It must agree with the 'POG' literal inside the SQL
    ''' text of the fetch and delete commands.
    ''' </summary>
    Private Const STR_POG As String = "POG"

    Private _roleId As String = String.Empty
    Public Property OverrideClosingPeriod() As String
        Get
            Return _overrideClosingPeriod
        End Get
        Set(ByVal value As String)
            ' Nothing is turned into an empty string, so the backing field is never Nothing and
            ' the Equals call stays valid. Only a value that differs counts as a change and marks
            ' the object dirty.
            If value Is Nothing Then value = String.Empty
            If Not _overrideClosingPeriod.Equals(value) Then
                _overrideClosingPeriod = value
                PropertyHasChanged("OverrideClosingPeriod")
            End If
        End Set
    End Property
    Private _overrideClosingPeriod As String = String.Empty

    Public Property OverrideClosingDate() As String
        Get
            Return _overrideClosingDate
        End Get
        Set(ByVal value As String)
            If value Is Nothing Then value = String.Empty
            If Not _overrideClosingDate.Equals(value) Then
                _overrideClosingDate = value
                PropertyHasChanged("OverrideClosingDate")
            End If
        End Set
    End Property
    Private _overrideClosingDate As String = String.Empty

    Public Property RoleID() As String
        Get
            Return _roleId
        End Get
        Set(ByVal Value As String)
            ' RoleID, RoleName, PassLen and PasInterval check write authorization first and throw
            ' when it is denied. The override and default properties skip that check.
            CanWriteProperty("RoleID", True)
            If Value Is Nothing Then Value = String.Empty
            If Not _roleId.Equals(Value) Then
                ' The role id is also the identity returned by GetIdValue and the INS_KEY sent on
                ' save.
                _roleId = Value
                PropertyHasChanged("RoleID")
            End If
        End Set
    End Property
    Private _roleName As String = String.Empty

    Public Property RoleName() As String
        Get
            Return _roleName
        End Get
        Set(ByVal Value As String)
            CanWriteProperty("RoleName", True)
            If Value Is Nothing Then Value = String.Empty
            If Not _roleName.Equals(Value) Then
                _roleName = Value
                PropertyHasChanged("RoleName")
            End If
        End Set
    End Property

    Public Property PassLen() As Integer
        Get
            Return _passLen
        End Get
        Set(ByVal Value As Integer)
            CanWriteProperty("PassLen", True)
            If Not _passLen.Equals(Value) Then
                _passLen = Value
                PropertyHasChanged("PassLen")
            End If
        End Set
    End Property
    Private _passLen As Integer = 0

    Public Property PasInterval() As Integer
        Get
            Return _pasInterval
        End Get
        Set(ByVal Value As Integer)
            CanWriteProperty("PasInterval", True)
            If Not _pasInterval.Equals(Value) Then
                _pasInterval = Value
                PropertyHasChanged("PasInterval")
            End If
        End Set
    End Property
    Private _pasInterval As Integer = 0

    ''' <summary>
    ''' Raw SUN_DATA text from the last fetch, or empty for an object not read from the database.
    ''' AddInsertParameters writes the fields into it before sending it.
    ''' </summary>
    Private _data As String = String.Empty

    Public Property DefaultDashboard() As String
        Get
            Return _defaultDashboard
        End Get
        Set(ByVal value As String)
            If value Is Nothing Then value = String.Empty
            If Not _defaultDashboard.Equals(value) Then
                _defaultDashboard = value
                PropertyHasChanged("DefaultDashboard")
            End If
        End Set
    End Property
    Private _defaultDashboard As String = String.Empty

    Public Property DefaultEntity() As String
        Get
            Return _defaultEntity
        End Get
        Set(ByVal value As String)
            If value Is Nothing Then value = String.Empty
            If Not _defaultEntity.Equals(value) Then
                _defaultEntity = value
                PropertyHasChanged("DefaultEntity")
            End If
        End Set
    End Property
    Private _defaultEntity As String = String.Empty

    ''' <summary>
    ''' Override this method to return a unique identifying property of this object.
    ''' </summary>
    ''' <returns>A unique object property used to identify
    ''' this object.</returns>
    ''' <remarks>
    ''' <para>
    ''' Override this method to return a unique identifying 
    ''' property of this object. This value is used by
    ''' <see cref="ToString">ToString</see> to provide an appropriate
    ''' textual representation of the object's value. The value
    ''' is also used by the <see cref="Equals">Equals</see> method
    ''' to compare object values.
    ''' </para>
    ''' <para>
    ''' By default, <see cref="ToString">ToString</see> returns the
    ''' type name of the object instance. Similarly, the 
    ''' <see cref="Equals">Equals</see> method simply compares
    ''' object references instead of underlying values. Overriding
    ''' <b>GetIdValue</b> and returning a unique identifier is 
    ''' <b>required</b> by all business objects.
    ''' </para>
    ''' </remarks>
    Protected Overrides Function GetIdValue() As Object

        Return _roleId

    End Function

#End Region
    ''' <summary>
    ''' Always reads the group from the database, not from a cache. A missing row and a stored
    ''' length of 0 both give PassLen 0 and fall back to the policy. For example, a group storing 8
    ''' returns 8, while one storing nothing returns the policy's MinimumPasswordLength.
    ''' </summary>
    Public Shared Function MinPassLen(ByVal RoleID) As Integer
        Dim ret As Integer 'help look at PassLen variables
        ret = DataPortal.Fetch(Of OG)(New Criteria(CStr(RoleID))).PassLen
        If ret = 0 Then
            ret = PasswordRules.GetPasswordRules().MinimumPasswordLength.ToInteger 'now we should take it from Password Rule Object ("POPR")
            TextLogger.Debug("min password length is taken from password policy = {0}", ret)
        Else
            TextLogger.Debug("min password length is taken from group {0} = {1}", RoleID, ret)
        End If
        Return ret
    End Function

    Private Sub AddSharedCommonRules()
        ' this adds IO common rules AND SCHEMA rules

        For Each c As ClassField In ClassSchema(Of OG)._fieldList
            ' Rules come from the class schema. A field flagged Required gets StringRequired, and
            ' a field with a regex pattern gets RegExMatch, each keyed by the schema field name. A
            ' single field can get both.
            If c.Required Then Me.ValidationRules.AddRule(AddressOf Validation.CommonRules.StringRequired, c.FieldName)
            If Not String.IsNullOrEmpty(c.RegexPattern) Then Me.ValidationRules.AddRule(AddressOf Validation.CommonRules.RegExMatch, New Validation.CommonRules.RegExRuleArgs(c.FieldName, c.RegexPattern))
        Next

    End Sub

    Protected Overrides Sub AddBusinessRules()

        AddSharedCommonRules()

        MyBase.AddBusinessRules()

    End Sub

    Private Sub New()
        ' require use of factory methods
        ' specify this sub as Private if no children otherwise Public
    End Sub

    ' create new object
#Region " Factory Methods "

    ''' <summary>
    ''' Builds the object directly and bypasses DataPortal_Create. As a result, no role id is set
    ''' and no rules are checked at creation.
    ''' </summary>
    Public Shared Function BlankOG() As OG
        Return New OG()
    End Function

    Public Shared Function NewOG(ByVal roleId As String) As OG

        ' Runs DataPortal_Create, which stores the id and checks all rules so that a new object
        ' shows its broken rules at once.
        Return DataPortal.Create(Of OG)(New Criteria(roleId))

    End Function

    Public Shared Function NewBO(ByVal roleId As String) As OG

        Return NewOG(roleId)

    End Function

    Public Shared Function GetOG(ByVal roleId As String) As OG

        ' A role id with no row still returns an object with empty fields, because FetchObject
        ' returns quietly on an empty result.
        Return DataPortal.Fetch(Of OG)(New Criteria(roleId))

    End Function

    Public Shared Function GetBO(ByVal roleId As String) As OG

        Return GetOG(roleId)

    End Function

    Public Shared Sub DeleteOG(ByVal roleId As String)


        ' Deletes the row immediately by key, without loading the object first.
        DataPortal.Delete(New Criteria(roleId))

    End Sub

    Public Overrides Function Save() As OG

        ' Throws ValidationException before any database work when there is nothing to save or a
        ' rule is broken. The list cache is cleared before the base save, so even a failed save
        ' makes the next list read reload.
        If Not IsDirty() Then Throw New Validation.ValidationException(SatResourceProxy.ResStr("NOTDIRTY"))
        If Not IsSavable() Then Throw New Validation.ValidationException(String.Format(SatResourceProxy.ResStr("INVALID"), SatResourceProxy.ResStr("CA")))

        OGInfoList.InvalidateCache()
        Return MyBase.Save()
    End Function

    'now to create clone
    Public Function CloneOG(ByVal CloningCode As String) As OG
        ' MyBase.Clone gives a deep copy. The copy gets the new id and is marked new, so saving it
        ' goes through DataPortal_Insert. Its rules are then rechecked against the new id.
        Dim clonedOG As OG = MyBase.Clone

        clonedOG._roleId = CloningCode
        clonedOG.MarkNew()
        clonedOG.ValidationRules.CheckRules()
        clonedOG.ApplyEdit()
        Return clonedOG
    End Function
#End Region

#Region " Data Access & Object Fetch "

    ''' <summary>
    ''' RunLocal keeps creation on the client, since creation needs no database.
    ''' </summary>
    <RunLocal()> _
    Private Overloads Sub DataPortal_Create(ByVal criteria As Criteria)
        _roleId = criteria.RoleId
        ValidationRules.CheckRules()
    End Sub

    Private Overloads Sub DataPortal_Fetch(ByVal criteria As Criteria)
        'no concurrency for this
        Using cn As New SqlConnection(Database.LanletecConnection)
            cn.Open()
            ExecuteFetch(cn, criteria)
        End Using

    End Sub

    Private Overloads Sub ExecuteFetch(ByVal cn As SqlConnection, ByVal criteria As Criteria)

        Using cm As SqlCommand = cn.CreateCommand
            cm.CommandType = CommandType.Text
            cm.CommandText = <Script>SELECT * FROM [dbo].[SSINSTAL] WHERE [INS_KEY] = @INS_KEY AND [INS_TB] = 'POG'</Script>.Value()
            ' A Nothing role id is sent as an empty string, so the parameter always has a value.
            cm.Parameters.AddWithValue("@INS_KEY", If(criteria.RoleId, String.Empty))
            Using dr As New SafeDataReader(cm.ExecuteReader)
                FetchObject(dr)
                ' Rules are checked after loading so that broken rules reflect the stored data.
                ' FetchChildren then runs on the same reader.
                ValidationRules.CheckRules()
                FetchChildren(dr)
            End Using

        End Using

    End Sub

    Private Sub FetchObject(ByVal dr As SafeDataReader)

        ' One row is expected, and only the first row is read. With none, the fields stay empty.
        If Not dr.Read() Then Return
        _roleId = dr.GetString("INS_KEY").Trim
        _data = dr.GetString("SUN_DATA").Trim
        ' The role name keeps its leading spaces because only TrimEnd is applied. The other text
        ' subfields are trimmed on both sides.
        _roleName = ClassSchema(Of OG).GetSubData("_roleName", _data).TrimEnd
        ' TryParse leaves 0 when the subfield is blank or not a number, so "" or "ab" gives
        ' PassLen 0. MinPassLen treats 0 as not set.
        Integer.TryParse(ClassSchema(Of OG).GetSubData("_passLen", _data), _passLen)
        Integer.TryParse(ClassSchema(Of OG).GetSubData("_pasInterval", _data), _pasInterval)
        _defaultDashboard = ClassSchema(Of OG).GetSubData("_defaultDashboard", _data).Trim
        _defaultEntity = ClassSchema(Of OG).GetSubData("_defaultEntity", _data).Trim
        _overrideClosingPeriod = ClassSchema(Of OG).GetSubData("_overrideClosingPeriod", _data).Trim
        _overrideClosingDate = ClassSchema(Of OG).GetSubData("_overrideClosingDate", _data).Trim

    End Sub

    Private Sub FetchChildren(ByVal dr As SafeDataReader)
    End Sub

    Protected Overrides Sub DataPortal_Insert()

        Using cn As New SqlConnection(Database.LanletecConnection)
            cn.Open()
            ExecuteInsert(cn)
        End Using

    End Sub

    ''' <summary>
    ''' Insert and update call the same stored procedure with the same parameters from
    ''' AddInsertParameters.
    ''' </summary>
    Private Sub ExecuteInsert(ByVal cn As SqlConnection)

        Using cm As SqlCommand = cn.CreateCommand
            cm.CommandType = CommandType.StoredProcedure
            cm.CommandText = "velvatix_SSINSTAL_InsertUpdate"

            AddInsertParameters(cm)

            cm.ExecuteNonQuery()

        End Using

    End Sub

    Private Overloads Sub AddInsertParameters(ByVal cm As SqlCommand)

        Dim pTable As New SqlParameter("@INS_TB", STR_POG)
        cm.Parameters.Add(pTable)

        Dim pKey As New SqlParameter("@INS_KEY", _roleId)
        cm.Parameters.Add(pKey)

        ' StrUtilities.Fill and then SetSubData place the tag plus the role id, and each field,
        ' into _data. The result goes out as @SUN_DATA alongside the tag and key parameters.
        StrUtilities.Fill(_data, 1, 6, STR_POG & _roleId, " "c)

        ClassSchema(Of OG).SetSubData("_roleName", _roleName, _data)
        ClassSchema(Of OG).SetSubData("_passLen", _passLen, _data)
        ClassSchema(Of OG).SetSubData("_pasInterval", _pasInterval, _data)
        ClassSchema(Of OG).SetSubData("_defaultDashboard", _defaultDashboard, _data)
        ClassSchema(Of OG).SetSubData("_defaultEntity", _defaultEntity, _data)
        ClassSchema(Of OG).SetSubData("_overrideClosingDate", _overrideClosingDate, _data)
        ClassSchema(Of OG).SetSubData("_overrideClosingPeriod", _overrideClosingPeriod, _data)

        Dim pData As New SqlParameter("@SUN_DATA", _data)
        cm.Parameters.Add(pData)

    End Sub

    Protected Overrides Sub DataPortal_Update()

        Using cn As New SqlConnection(Database.LanletecConnection)
            cn.Open()
            ' The connection is opened even for a clean object, but only a dirty object sends the
            ' update.
            If MyBase.IsDirty Then ExecuteUpdate(cn)

        End Using

    End Sub

    Private Sub ExecuteUpdate(ByVal cn As SqlConnection)

        Using cm As SqlCommand = cn.CreateCommand
            cm.CommandType = CommandType.StoredProcedure
            cm.CommandText = "velvatix_SSINSTAL_InsertUpdate"

            AddInsertParameters(cm)

            cm.ExecuteNonQuery()

        End Using

    End Sub

    ''' <summary>
    ''' Runs when a fetched object marked for deletion is saved, and reuses the key-based delete
    ''' with this object's id.
    ''' </summary>
    Protected Overrides Sub DataPortal_DeleteSelf()

        DataPortal_Delete(New Criteria(_roleId))

    End Sub

    Private Overloads Sub DataPortal_Delete(ByVal criteria As Criteria)

        Using cn As New SqlConnection(Database.LanletecConnection)
            cn.Open()
            ExecuteDelete(cn, criteria)
        End Using

    End Sub

    Private Overloads Sub ExecuteDelete(ByVal cn As SqlConnection, ByVal criteria As Criteria)

        Using cm As SqlCommand = cn.CreateCommand
            cm.CommandType = CommandType.Text
            ' Removes only this role's 'POG' row. Rows with other tags that share the same key
            ' stay untouched.
            cm.CommandText = <Script>DELETE FROM [dbo].[SSINSTAL] WHERE [INS_KEY] = @INS_KEY AND [INS_TB] = 'POG'</Script>.Value()
            cm.Parameters.AddWithValue("@INS_KEY", If(criteria.RoleId, String.Empty))
            cm.ExecuteNonQuery()
        End Using

    End Sub

    Public Shared Function Exists(ByVal roleId As String) As Boolean

        ' Answers from OGInfoList rather than from a direct database query, using its trimmed code
        ' match.
        Return OGInfoList.ContainsCode(roleId)

    End Function

#Region "For IGenPartObject"
    ''' <summary>
    ''' These IGenPartObject members expose the class to generic code: cloning, fetching by id, the
    ''' standard command set, the type name, the short name and the list used for queries.
    ''' </summary>
    Public Function CloneBO(ByVal newId As String) As Object Implements velvatix.Helper.IGenPartObject.CloneBO
        Return CloneOG(newId)
    End Function

    Public Function getBO1(ByVal id As String) As Object Implements velvatix.Helper.IGenPartObject.GetBO
        Return GetBO(id)
    End Function

    Public Function myCommands() As String() Implements velvatix.Helper.IGenPartObject.myCommands
        Return velvatix.Helper.Action.StandardReferenceCommands()
    End Function

    Public Function myFullName() As String Implements velvatix.Helper.IGenPartObject.myFullName
        Return Me.GetType.ToString()
    End Function

    Public Function myName() As String Implements velvatix.Helper.IGenPartObject.myName
        Return "OG"
    End Function

    Public Function myQueryList() As System.Collections.IList Implements velvatix.Helper.IGenPartObject.myQueryList
        Return OGInfoList.GetOGInfoList()
    End Function

#End Region

#Region "Private Class"
    ''' <summary>
    ''' Serializable so the DataPortal can carry it. It holds only the role id, which may be
    ''' Nothing.
    ''' </summary>
    <Serializable()> _
    Private Class Criteria
        Public RoleId As String
        Public Sub New(ByVal roleId As String)
            Me.RoleId = roleId
        End Sub
    End Class

#End Region
#End Region

End Class
