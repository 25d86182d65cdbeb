Imports System.Data.SqlClient
Imports Csla
Imports Csla.Data
Imports Velvatix.Helper
Imports Velvatix.Helper.Context

''' <summary>
''' Holds one user record. Every field except the id is kept as a sub-field of a single SUN_DATA
''' string in an SSINSTAL row whose INS_TB is 'POD'.
''' </summary>
<Serializable()> _
 Public Class OD
  Inherits BusinessBase(Of OD)
  Implements Velvatix.Helper.IGenPartObject

#Region " Private Fields "

  ''' <summary>
  ''' Key of the user's SSINSTAL row (INS_KEY). Only DataPortal_Create, FetchObject and CloneOD set
  ''' it.
  ''' </summary>
  Private _userId As String = String.Empty
  Private _name As String = String.Empty
  Private _roleId As String = String.Empty
  ''' <summary>
  ''' A pending plain-text password, hashed only when AddInsertParameters writes the record. It is
  ''' never read back from the database, so after a fetch it stays empty.
  ''' </summary>
  Private _password As String = String.Empty
  Private _transDrv As String = String.Empty
  Private _printDrv As String = String.Empty
  Private _workDrv As String = String.Empty
  Private _lang As String = String.Empty
  ''' <summary>
  ''' The whole stored SUN_DATA string. It is kept from the fetch so that AddInsertParameters
  ''' rewrites sub-fields inside it, and sub-fields not written, such as existing password hashes,
  ''' stay as stored.
  ''' </summary>
  Private _data As String = String.Empty
  ''' <summary>
  ''' Stored as "Y" or as an empty string; IsWebUser turns it into a Boolean.
  ''' </summary>
  Private _isWebUser As String = String.Empty
  Private _suspend As String = String.Empty
  Private _emplCode As String = String.Empty
  Private _email As String = String.Empty
  Private _windowsLiveAccount As String = String.Empty
  Private _defaultDashboard As String = String.Empty
  Private _LDAPUserId As String = String.Empty
  ''' <summary>
  ''' Set to "Y" by DataPortal_Create and ResetPassword, and cleared by ApplyNewPassword.
  ''' </summary>
  Private _neverLogin As String = String.Empty

#End Region

#Region " Business Methods "

#Region " Properties and Methods "


  <System.ComponentModel.DataObjectField(True, False)> _
  Public ReadOnly Property UserId() As String
   Get
    CanReadProperty("UserId", True)
    Return _userId
   End Get
  End Property

  Public Property Name() As String
   Get
    CanReadProperty("Name", True)
    Return _name
   End Get
   Set(ByVal value As String)
    CanWriteProperty("Name", True)
    If value Is Nothing Then value = String.Empty
    If Not _name.Equals(value) Then
     _name = value
     PropertyHasChanged("Name")
    End If
   End Set
  End Property

  Public Property RoleId() As String
   Get
    CanReadProperty("RoleId", True)
    Return _roleId
   End Get
   Set(ByVal value As String)
    CanWriteProperty("RoleId", True)
    If value Is Nothing Then value = String.Empty
    If Not _roleId.Equals(value) Then
     _roleId = value
     PropertyHasChanged("RoleId")
    End If
   End Set
  End Property

  ''' <summary>
  ''' The getter always returns an empty string, so no password text leaves the object. The setter
  ''' does nothing unless the current user is the super-user code, and it also ignores Nothing or
  ''' empty values, so a blank form field does not clear a pending password.
  ''' </summary>
  Public Property Password() As String
   Get
    Return String.Empty
   End Get
   Set(ByVal value As String)
    If Not velvatixContext.CurrentUserCode = "VELVATIX" Then Return
    If String.IsNullOrEmpty(value) Then Return
    If Not _password.Equals(value) Then
     _password = value
     PropertyHasChanged("Password")
    End If
   End Set
  End Property

  Public Property TransDrv() As String
   Get
    CanReadProperty("TransDrv", True)
    Return _transDrv
   End Get
   Set(ByVal value As String)
    CanWriteProperty("TransDrv", True)
    If value Is Nothing Then value = String.Empty
    If Not _transDrv.Equals(value) Then
     _transDrv = value
     PropertyHasChanged("TransDrv")
    End If
   End Set
  End Property

  Public Property PrintDrv() As String
   Get
    CanReadProperty("PrintDrv", True)
    Return _printDrv
   End Get
   Set(ByVal value As String)
    CanWriteProperty("PrintDrv", True)
    If value Is Nothing Then value = String.Empty
    If Not _printDrv.Equals(value) Then
     _printDrv = value
     PropertyHasChanged("PrintDrv")
    End If
   End Set
  End Property

  Public Property WorkDrv() As String
   Get
    CanReadProperty("WorkDrv", True)
    Return _workDrv
   End Get
   Set(ByVal value As String)
    CanWriteProperty("WorkDrv", True)
    If value Is Nothing Then value = String.Empty
    If Not _workDrv.Equals(value) Then
     _workDrv = value
     PropertyHasChanged("WorkDrv")
    End If
   End Set
  End Property

  Public Property Lang() As String
   Get
    CanReadProperty("Lang", True)
    Return _lang
   End Get
   Set(ByVal value As String)
    CanWriteProperty("Lang", True)
    If value Is Nothing Then value = String.Empty
    If Not _lang.Equals(value) Then
     _lang = value
     PropertyHasChanged("Lang")
    End If
   End Set
  End Property

  Public Property EmplCode() As String
   Get
    Return _emplCode
   End Get
   Set(ByVal value As String)
    CanWriteProperty("EmplCode", True)
    If value Is Nothing Then value = String.Empty
    If Not _emplCode.Equals(value) Then
     _emplCode = value
     PropertyHasChanged("EmplCode")
    End If
   End Set
  End Property

  Public Property Email() As String
   Get
    Return _email
   End Get
   Set(ByVal value As String)
    If value Is Nothing Then value = String.Empty
    If Not _email.Equals(value) Then
     _email = value
     PropertyHasChanged("Email")
    End If
   End Set
  End Property

  Public Property WindowsLiveAccount() As String
   Get
    Return _windowsLiveAccount
   End Get
   Set(ByVal value As String)
    If value Is Nothing Then value = String.Empty
    If Not _windowsLiveAccount.Equals(value) Then
     _windowsLiveAccount = value
     PropertyHasChanged("WindowsLiveAccount")
    End If
   End Set
  End Property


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

  Public Property LDAPUserId() As String
   Get
    Return _LDAPUserId
   End Get
   Set(ByVal value As String)
    If value Is Nothing Then value = String.Empty
    If Not _LDAPUserId.Equals(value) Then
     _LDAPUserId = value
     PropertyHasChanged("LDAPUserId")
    End If
   End Set
  End Property

  Public Property IsWebUser() As Boolean
   Get
    ' The comparison ignores case, so "y" also reads as True; any other stored text reads as
    ' False.
    Return _isWebUser.Equals("Y", StringComparison.OrdinalIgnoreCase)
   End Get
   Set(ByVal value As Boolean)
    ' Compares Booleans, so a stored "y" set to True is not rewritten. False is stored as an empty
    ' string, not as another letter.
    If Not Me.IsWebUser.Equals(value) Then
     _isWebUser = If(value, "Y", String.Empty)
     PropertyHasChanged("IsWebUser")
    End If
   End Set
  End Property

  Public Property Suspend() As String
   Get
    Return _suspend
   End Get
   Set(ByVal value As String)
    value = StrUtilities.Nz(value, String.Empty)
    If Not _suspend.Equals(value) Then
     _suspend = value
     PropertyHasChanged("Suspend")
    End If
   End Set
  End Property

  Protected Overrides Function GetIdValue() As Object
   Return _userId

  End Function

  ''' <summary>
  ''' Changes the current user's own password. Every check (old password, password rules, history,
  ''' role minimum length) runs before anything is written, so a failed check changes nothing.
  ''' </summary>
  Public Shared Sub ApplyNewPassword(ByVal Oldpass As String, ByVal newpass As String)
   If Not SecurityCheck.PassValid(Oldpass) Then Throw New Security.SecurityException(SatResourceProxy.ResStr("ODINVALIDOLDPASS"))
   Dim Msg As String = String.Empty
   If Not velvatix.UsrMan.PasswordRules.IsPasswordObeyedRules(newpass, Msg) Then
    Throw New Security.SecurityException(Msg)
   End If
   ' The history check runs only when the password rules forbid reusing old passwords.
   If velvatix.UsrMan.PasswordRules.GetPasswordRules.DonotUseOldPassword Then
    If (velvatix.Helper.UserPasswordHistory.GetPasswordHistory(Velvatix.Helper.Context.velvatixContext.CurrentUserCode()).IsPasswordHasBeenUsed(newpass)) Then
     Throw New Security.SecurityException("This password has been used before")
    End If
   End If
   Dim userId As String = Velvatix.Helper.Context.velvatixContext.CurrentUserCode
   ' Existence is checked against the cached ODInfoList.
   If OD.Exists(userId) Then
    Dim O = Csla.DataPortal.Fetch(Of OD)(New Criteria(userId))
    Dim MinPassLen = OG.MinPassLen(O.RoleId)
    ' A minimum of 0 turns the length check off. With a minimum of 8, a 6-character password
    ' throws PASSTOOSHORT.
    If MinPassLen > 0 And newpass.Length < MinPassLen Then
     Throw New Security.SecurityException(String.Format(SatResourceProxy.ResStr("PASSTOOSHORT"), MinPassLen))
    End If
    ' Setting the field directly bypasses the Password setter's super-user check, so ordinary
    ' users can change their own password here.
    O._password = newpass
    O._neverLogin = String.Empty
    ' SaveNewPass forces the object dirty, because the fields above were set without
    ' PropertyHasChanged.
    O.SaveNewPass()
    ' The password enters the history only after the save has returned.
    velvatix.Helper.UserPasswordHistory.RegisterPassword(userId, newpass)
   Else
    ExceptionThower.BusinessRuleStop("User {0} is not exists", userId)
   End If
  End Sub


  ''' <summary>
  ''' For any other user, the function ends without a Return and yields the Boolean default, False.
  ''' </summary>
  Public Shared Function CanResetPassword() As Boolean
   If velvatixContext.CurrentUserCode = "VELVATIX" Then
    Return True
   End If
  End Function


  ''' <summary>
  ''' Stores the given password, or the PBSRESET value when none is given, marks the user as never
  ''' logged in, and saves at once. AddInsertParameters turns PBSRESET into reset hashes rather than
  ''' hashing the word itself.
  ''' </summary>
  Public Sub ResetPassword(Optional ByVal NewPassword As String = "PBSRESET")
   Me.MarkDirty()
   Me._password = StrUtilities.Nz(NewPassword, "PBSRESET")
   _neverLogin = "Y"
   Me.SaveNewPass()
  End Sub

#End Region

#Region " Validation Rules "

  ''' <summary>
  ''' Validation rule: the super-user record must have a blank Suspend value; every other user
  ''' passes.
  ''' </summary>
  Private Shared Function SuspenseUser(ByVal Target As Object, ByVal e As Csla.Validation.RuleArgs) As Boolean
   Dim O As OD = CType(Target, OD)
   If (O.UserId = "VELVATIX") Then
    ' Trim makes a value of only spaces count as blank.
    If String.IsNullOrEmpty(O._suspend.Trim) Then
     Return True
    Else
     e.Description = SatResourceProxy.ResStr("Can not suspend or close the Super user")
     Return False
    End If
   End If
   Return True
  End Function


#End Region

#End Region

#Region " Validation Rules "

  Private Sub AddSharedCommonRules()

   Me.ValidationRules.AddRule(AddressOf SuspenseUser, "Suspend")
   ' RoleId must be a code known to OGInfoList.
   Me.ValidationRules.AddRule(AddressOf OGInfoList.ContainsCode, "RoleId")

  End Sub

  Protected Overrides Sub AddBusinessRules()
   AddSharedCommonRules()

   Dim item As ClassField
   ' Rules come from the schema's field list. Required fields get StringRequired at priority 0 and
   ' patterned fields get RegExMatch at priority 1. With Csla's default ProcessThroughPriority of
   ' 0, a failed required check skips the pattern check for that field.
   For Each item In ClassSchema(Of OD)._fieldList
    If item.Required Then
     Me.ValidationRules.AddRule(AddressOf Csla.Validation.CommonRules.StringRequired, item.FieldName, 0)
    End If
    If Not String.IsNullOrEmpty(item.RegexPattern) Then
     Me.ValidationRules.AddRule(AddressOf Csla.Validation.CommonRules.RegExMatch, _
         New Csla.Validation.CommonRules.RegExRuleArgs(item.FieldName, item.RegexPattern), 1)
    End If
   Next
   MyBase.AddBusinessRules()
  End Sub

#End Region

#Region " Constants "
  ''' <summary>
  ''' Table code for user rows. It must match the 'POD' literal in the fetch and delete SQL.
  ''' </summary>
  Private Const STR_ODN As String = "POD"
  Friend Const RES_SchemaOD As String = "schemaOD"

#End Region

#Region " Factory Methods "

  Private Sub New()
  End Sub

#End Region

  ''' <summary>
  ''' Builds an instance directly, without the data portal, so no id is set and no rules are
  ''' checked.
  ''' </summary>
  Public Shared Function BlankOD() As OD
   Return New OD()
  End Function

  ''' <summary>
  ''' Creation runs locally, sets the id, flags the user as never logged in and checks rules.
  ''' </summary>
  Public Shared Function NewOD(ByVal userId As String) As OD
   Return CSLA.DataPortal.Create(Of OD)(New Criteria(userId))
  End Function

  Public Shared Function NewBO(ByVal userId As String) As OD
   Return NewOD(userId)
  End Function


  Public Shared Function GetOD(ByVal userId As String) As OD
   Return CSLA.DataPortal.Fetch(Of OD)(New Criteria(userId))
  End Function

  Public Shared Function GetBO(ByVal userId As String) As OD
   Return GetOD(userId)
  End Function

  ''' <summary>
  ''' The super-user code is guarded before the row is deleted and the cache cleared.
  ''' </summary>
  Public Shared Sub DeleteOD(ByVal userId As String)
   If userId = "VELVATIX" Then
    ExceptionThower.BusinessRuleStop(SatResourceProxy.ResStr("Cannot delete super user"))
   End If
   CSLA.DataPortal.Delete(New Criteria(userId))
   ODInfoList.InvalidateCache()
  End Sub

  ''' <summary>
  ''' Clears the cached list before saving so the next lookup reloads it.
  ''' </summary>
  Public Overloads Overrides Function Save() As OD
   If Not Me.IsDirty Then Throw New Validation.ValidationException(SatResourceProxy.ResStr("NOTDIRTY"))
   If Not Me.IsSavable Then Throw New Validation.ValidationException(String.Format(SatResourceProxy.ResStr("INVALID"), SatResourceProxy.ResStr("OD")))
   ODInfoList.InvalidateCache()
   ' A new user saved without a password gets the reset value. For id "U1", the record then stores
   ' Hash("") and Hash("U1").
   If Me.IsNew AndAlso String.IsNullOrEmpty(_password) Then
    Me._password = "PBSRESET"
   End If
   Return MyBase.Save()
  End Function

  ''' <summary>
  ''' Besides the new id and new status, the copy gets the reset password, so it never carries a
  ''' password over from the source.
  ''' </summary>
  Public Function CloneOD(ByVal CloningCode As String) As OD
   Dim oth As OD = MyBase.Clone
   oth._userId = CloningCode
   oth._password = "PBSRESET"
   oth.MarkNew()
   oth.ValidationRules.CheckRules()
   Return oth
  End Function


#Region " Data Access - Fetch "

  ''' <summary>
  ''' MarkDirty forces the save to run. ApplyEdit closes any open edit level, because Csla refuses
  ''' to save an object that is still being edited.
  ''' </summary>
  Private Function SaveNewPass() As OD
   Me.MarkDirty()
   Me.ApplyEdit()
   Return MyBase.Save()
  End Function



  <RunLocal()> _
  Private Overloads Sub DataPortal_Create(ByVal criteria As Criteria)
   _userId = criteria.UserId
   ' Every new user starts flagged as never having logged in.
   _neverLogin = "Y"
   Me.ValidationRules.CheckRules()
  End Sub

  Private Overloads Sub DataPortal_Fetch(ByVal criteria As Criteria)
   Using cn As SqlConnection = New SqlConnection(Database.LanletecConnection)
    cn.Open()
    Me.ExecuteFetch(cn, criteria)
   End Using
  End Sub

  Private Overloads Sub ExecuteFetch(ByVal cn As SqlConnection, ByVal criteria As Criteria)
   Using cm As SqlCommand = cn.CreateCommand
    cm.CommandType = CommandType.Text
    ' Reads the single user row by key and table code, with the key passed as a parameter.
    cm.CommandText = " SELECT * FROM [dbo].[SSINSTAL] WHERE [INS_KEY] = @INS_KEY AND [INS_TB] = 'POD'"
    cm.Parameters.AddWithValue("@INS_KEY", If(criteria.UserId, String.Empty))
    Using dr As New SafeDataReader(cm.ExecuteReader)
     Me.FetchObject(dr)
     Me.ValidationRules.CheckRules()
    End Using
   End Using
  End Sub

  Private Overloads Sub FetchObject(ByVal dr As SafeDataReader)
   ' Then it's time to load the properties as stored in the database
   If dr.Read Then
    _userId = dr.GetString("INS_KEY").Trim
    ' Each field below is cut from this string by ClassSchema using the field's name. The password
    ' hashes are not read into the object.
    _data = dr.GetString("SUN_DATA").Trim()
    _name = ClassSchema(Of OD).GetSubData("_name", _data).Trim()
    _roleId = ClassSchema(Of OD).GetSubData("_roleId", _data).Trim()
    _transDrv = ClassSchema(Of OD).GetSubData("_transDrv", _data).Trim()
    _printDrv = ClassSchema(Of OD).GetSubData("_printDrv", _data).Trim()
    _workDrv = ClassSchema(Of OD).GetSubData("_workDrv", _data).Trim()
    _lang = ClassSchema(Of OD).GetSubData("_lang", _data).Trim()
    _email = ClassSchema(Of OD).GetSubData("_email", _data).Trim()
    _emplCode = ClassSchema(Of OD).GetSubData("_emplCode", _data).Trim()
    _defaultDashboard = ClassSchema(Of OD).GetSubData("_defaultDashboard", _data).Trim()
    _LDAPUserId = ClassSchema(Of OD).GetSubData("_LDAPUserId", _data).Trim()
    _isWebUser = ClassSchema(Of OD).GetSubData("_isWebUser", _data).Trim()
    _suspend = ClassSchema(Of OD).GetSubData("_suspend", _data).Trim()
    _neverLogin = ClassSchema(Of OD).GetSubData("_neverLogin", _data).Trim()
    _windowsLiveAccount = ClassSchema(Of OD).GetSubData("_windowsLiveAccount", _data).Trim()

   End If

  End Sub

#End Region

#Region " Data Access - Insert "

  ''' <summary>
  ''' Insert and update share the InsertUpdate procedure, which writes the whole record.
  ''' </summary>
  Protected Overrides Sub DataPortal_Insert()
   Using cn As SqlConnection = New SqlConnection(Database.LanletecConnection)
    cn.Open()
    ExecuteInsert(cn)
   End Using
  End Sub

  Private Overloads Sub ExecuteInsert(ByVal cn As SqlConnection)
   Using cm As SqlCommand = cn.CreateCommand
    cm.CommandType = CommandType.StoredProcedure
    cm.CommandText = "velvatix_SSINSTAL_InsertUpdate"
    Me.AddInsertParameters(cm)
    cm.ExecuteNonQuery()
   End Using

  End Sub

  Private Overloads Sub AddInsertParameters(ByVal cm As SqlCommand)
   ' Add the new record
   cm.Parameters.AddWithValue("@INS_TB", OD.STR_ODN)
   cm.Parameters.AddWithValue("@INS_KEY", _userId)
   ' The lookup text is the table code followed by the id; for id "U1" it is "PODU1".
   Dim LookUp As String = STR_ODN + _userId
   Velvatix.Helper.StrUtilities.Fill(_data, 1, 6, LookUp, " ")
   ClassSchema(Of OD).SetSubData("_name", _name, _data)
   ClassSchema(Of OD).SetSubData("_roleId", _roleId, _data)
   ' Password sub-fields are written only when a password is pending. Otherwise the hashes already
   ' held in _data from the fetch are kept.
   If Not String.IsNullOrEmpty(_password) Then
    ' The reset value is never stored itself: the first hash is of an empty string and the second
    ' is of the user id alone.
    If _password = "PBSRESET" Then
     ClassSchema(Of OD).SetSubData("_password", Velvatix.Helper.velvatixHash.Hash(String.Empty), _data)
     ClassSchema(Of OD).SetSubData("_password2", Velvatix.Helper.velvatixHash.Hash(_userId & String.Empty), _data)
    Else
     ClassSchema(Of OD).SetSubData("_password", Velvatix.Helper.velvatixHash.Hash(_password), _data)
     ' The second hash covers the id and the password together; for "U1" and "pw" it hashes
     ' "U1pw".
     ClassSchema(Of OD).SetSubData("_password2", Velvatix.Helper.velvatixHash.Hash(_userId & _password), _data)
    End If
   End If

   ClassSchema(Of OD).SetSubData("_transDrv", _transDrv, _data)
   ClassSchema(Of OD).SetSubData("_printDrv", _printDrv, _data)
   ClassSchema(Of OD).SetSubData("_workDrv", _workDrv, _data)
   ClassSchema(Of OD).SetSubData("_lang", _lang, _data)
   ClassSchema(Of OD).SetSubData("_email", _email, _data)
   ClassSchema(Of OD).SetSubData("_emplCode", _emplCode, _data)
   ClassSchema(Of OD).SetSubData("_defaultDashboard", _defaultDashboard, _data)
   ClassSchema(Of OD).SetSubData("_LDAPUserId", _LDAPUserId, _data)
   ClassSchema(Of OD).SetSubData("_isWebUser", _isWebUser, _data)
   ClassSchema(Of OD).SetSubData("_suspend", _suspend, _data)
   ClassSchema(Of OD).SetSubData("_neverLogin", _neverLogin, _data)
   ClassSchema(Of OD).SetSubData("_windowsLiveAccount", _windowsLiveAccount, _data)
   ' The whole record goes to the procedure as one parameter.
   cm.Parameters.AddWithValue("@SUN_DATA", _data)
  End Sub

#End Region

#Region " Data Access - Update "

  ''' <summary>
  ''' Updates reuse the insert path, which rewrites the whole record string.
  ''' </summary>
  Protected Overrides Sub DataPortal_Update()
   Me.DataPortal_Insert()
  End Sub

#End Region

#Region " Data Access - DeleteSelf "

  Protected Overrides Sub DataPortal_DeleteSelf()
   Me.DataPortal_Delete(New Criteria(_userId))
  End Sub

#End Region

#Region " Data Access - Delete "


  Private Overloads Sub DataPortal_Delete(ByVal criteria As Criteria)
   Using cn As New SqlConnection(Database.LanletecConnection)
    cn.Open()
    Me.ExecuteDelete(cn, criteria)
   End Using
  End Sub


  Private Overloads Sub ExecuteDelete(ByVal cn As SqlConnection, ByVal criteria As Criteria)
   Using cm As SqlCommand = cn.CreateCommand
    cm.CommandType = CommandType.Text
    ' Deletes only the user row with this key and table code 'POD'.
    cm.CommandText = "DELETE FROM [dbo].[SSINSTAL] WHERE [INS_KEY] = @INS_KEY AND [INS_TB] = 'POD'"
    cm.Parameters.AddWithValue("@INS_KEY", If(criteria.UserId, String.Empty))
    cm.ExecuteNonQuery()
   End Using
  End Sub

#End Region


  ''' <summary>
  ''' Answers from the cached ODInfoList, so it reflects the database as of the last load.
  ''' </summary>
  Public Shared Function Exists(ByVal userId As String) As Boolean
   Return ODInfoList.ContainsCode(userId)
  End Function

  Public Function CloneBO(ByVal newId As String) As Object Implements Velvatix.Helper.IBO.CloneBO
   Return Me.CloneOD(newId)
  End Function

  Function getBO1(ByVal id As String) As Object
   Return OD.GetOD(id)
  End Function

  ''' <summary>
  ''' The interface's GetBO goes through getBO1 to GetOD.
  ''' </summary>
  Private Function IGenPartObject_GetBO(ByVal id As String) As Object Implements Velvatix.Helper.IGenPartObject.GetBO
   Return Me.getBO1(id)
  End Function

  Public Function myCommands() As String() Implements Velvatix.Helper.IGenPartObject.myCommands
   Dim li = Velvatix.Helper.Action.StandardReferenceCommands.ToList
   ' The super user also gets a separator and the ResetPassword command.
   If velvatixContext.CurrentUserCode = "VELVATIX" Then
    li.Add("|")
    li.Add("ResetPassword")
   End If

   Return li.ToArray
  End Function

  Public Function myFullName() As String Implements Velvatix.Helper.IGenPartObject.myFullName
   Return Me.GetType.ToString
  End Function

  Public Function myName() As String Implements Velvatix.Helper.IGenPartObject.myName
   Return "OD"
  End Function

  Public Function myQueryList() As System.Collections.IList Implements Velvatix.Helper.IGenPartObject.myQueryList
   Return ODInfoList.GetODInfoList
  End Function

  ''' <summary>
  ''' The class is serializable so the criteria can be passed through the data portal.
  ''' </summary>
  <Serializable()> _
  Private Class Criteria
   Public UserId As String

   Public Sub New(ByVal userId As String)
    Me.UserId = userId
   End Sub
  End Class

 End Class
