Imports Csla
Imports Velvatix.Helper

''' <summary>
''' Read-only user record whose fields are set only by the private reader constructor; the
''' parameterless constructor leaves every field as an empty string.
''' </summary>
<Serializable()> _
 Public Class ODInfo
  Inherits ReadOnlyBase(Of ODInfo)
  Implements Velvatix.Helper.IInfo, IComparable

#Region " Business Methods "


  ''' <summary>
  ''' Marks UserId as the primary key and not database-generated for data-bound controls.
  ''' </summary>
  <System.ComponentModel.DataObjectField(True, False)> _
  Public ReadOnly Property UserId() As String
   Get
    Return _userId
   End Get
  End Property

  ''' <summary>
  ''' The interface's Code is the same trimmed user id as UserId.
  ''' </summary>
  Public ReadOnly Property Code() As String Implements Velvatix.Helper.IInfo.Code
   Get
    Return _userId
   End Get
  End Property

  Public ReadOnly Property Lang() As String
   Get
    Return _lang
   End Get
  End Property

  ''' <summary>
  ''' Explicit interface member kept private; it returns the same name as the public Description.
  ''' </summary>
  Private ReadOnly Property IInfo_Description() As String Implements Velvatix.Helper.IInfo.Description
   Get
    Return _name
   End Get
  End Property

  Public ReadOnly Property Description() As String
   Get
    Return _name
   End Get
  End Property

  Public ReadOnly Property RoleId() As String
   Get
    Return _roleId
   End Get
  End Property

  ''' <summary>
  ''' The interface's LookUp is the role id.
  ''' </summary>
  Public ReadOnly Property LookUp() As String Implements Velvatix.Helper.IInfo.LookUp
   Get
    Return _roleId
   End Get
  End Property

  Public ReadOnly Property Email() As String
   Get
    Return _email
   End Get
  End Property

  Public ReadOnly Property EmplCode() As String
   Get
    Return _emplCode
   End Get
  End Property

  Public ReadOnly Property DefaultDashboard() As String
   Get
    Return _defaultDashboard
   End Get
  End Property

  Public ReadOnly Property LDAPUserId() As String
   Get
    Return _LDAPUserId
   End Get
  End Property

  Public ReadOnly Property IsWebUser() As Boolean
   Get
    ' Only "Y" in any case counts as true; an empty value or any other text gives False.
    Return _isWebUser.Equals("Y", StringComparison.OrdinalIgnoreCase)
   End Get
  End Property

  Public ReadOnly Property NeverLogin() As Boolean
   Get
    Return _neverLogin.Equals("Y", StringComparison.OrdinalIgnoreCase)
   End Get
  End Property

  ''' <summary>
  ''' (0) Active     '(1) Closed     '(2) Suspended
  ''' </summary>
  Public ReadOnly Property Status() As Byte
   Get
    ' Trims and upper-cases the code before matching, so " s " gives 2 and "c" gives 1; an empty
    ' or unknown code gives 0 (active).
    Select Case _suspend.Trim.ToUpper
     Case "S"
      Return 2 'StatusInactive
     Case "C"
      Return 1 'StatusClosed
     Case Else
      Return 0 ' StatusActive
    End Select
   End Get
  End Property

  Public ReadOnly Property Suspend() As String
   Get
    Return _suspend
   End Get
  End Property

  Public ReadOnly Property WindowsLiveAccount() As String
   Get
    Return _windowsLiveAccount
   End Get
  End Property


#End Region

#Region " Overrides "

  ''' <summary>
  ''' Gives the base class the user id as this object's identity value.
  ''' </summary>
  Protected Overrides Function GetIdValue() As Object
   Return _userId
  End Function

  Public Overloads Function CompareTo(ByVal ID As Object) As Integer Implements System.IComparable.CompareTo
   ' Compares the trimmed user id with the argument's trimmed string form, using culture-sensitive
   ' string ordering; a Nothing argument throws.
   Dim otherId = ID.ToString.Trim
   Return _userId.Trim.CompareTo(otherId)
  End Function

#End Region

  Public Sub InvalidateCache() Implements Velvatix.Helper.IInfo.InvalidateCache
   ' Clears the cache of the whole ODInfoList, not just this item, so the next list load rereads
   ' every record.
   ODInfoList.InvalidateCache()
  End Sub

#Region " Factory Methods "

  ''' <summary>
  ''' Expects the reader to be positioned on a row that has INS_KEY and SUN_DATA columns.
  ''' </summary>
  Friend Shared Function GetODInfo(ByVal dr As Data.SafeDataReader) As ODInfo
   Return New ODInfo(dr)
  End Function
  ''' <summary>
  ''' The result has all fields empty, so Status is 0 and IsWebUser and NeverLogin are False.
  ''' </summary>
  Friend Shared Function EmptyODInfo() As ODInfo
   Return New ODInfo()
  End Function

  Private Sub New(ByVal dr As Data.SafeDataReader)
   Fetch(dr)
  End Sub

#End Region

#Region " Data Access "

#Region " Fetch "

  ''' <summary>
  ''' Loads the scalar fields first, then children; FetchChildren currently does nothing.
  ''' </summary>
  Private Sub Fetch(ByVal dr As Data.SafeDataReader)
   Me.FetchObject(dr)
   Me.FetchChildren(dr)
  End Sub

  Private Sub FetchObject(ByVal dr As Data.SafeDataReader)
   ' load the properties
   _userId = dr.GetString("INS_KEY").Trim
   ' SUN_DATA holds several fields packed in one string; each is pulled out by name through the OD
   ' schema and trimmed. The three drive fields are stored, but no property exposes them.
   Dim data As String = dr.GetString("SUN_DATA").TrimEnd
   _name = ClassSchema(Of OD).GetSubData("_name", data).Trim()
   _roleId = ClassSchema(Of OD).GetSubData("_roleId", data).Trim()
   _transDrv = ClassSchema(Of OD).GetSubData("_transDrv", data).Trim()
   _printDrv = ClassSchema(Of OD).GetSubData("_printDrv", data).Trim()
   _workDrv = ClassSchema(Of OD).GetSubData("_workDrv", data).Trim()
   _lang = ClassSchema(Of OD).GetSubData("_lang", data).Trim()
   _email = ClassSchema(Of OD).GetSubData("_email", data).Trim()
   _emplCode = ClassSchema(Of OD).GetSubData("_emplCode", data).Trim()
   _defaultDashboard = ClassSchema(Of OD).GetSubData("_defaultDashboard", data).Trim()
   _LDAPUserId = ClassSchema(Of OD).GetSubData("_LDAPUserId", data).Trim()
   _isWebUser = ClassSchema(Of OD).GetSubData("_isWebUser", data).Trim()
   _suspend = ClassSchema(Of OD).GetSubData("_suspend", data).Trim()
   _neverLogin = ClassSchema(Of OD).GetSubData("_neverLogin", data).Trim()
   _windowsLiveAccount = ClassSchema(Of OD).GetSubData("_windowsLiveAccount", data).Trim()

  End Sub


  Private Sub FetchChildren(ByVal dr As Data.SafeDataReader)
   ' load child objects
  End Sub

#End Region

#End Region

#Region " Private Fields "

  ''' <summary>
  ''' Empty-string defaults let the Trim and Equals calls in the properties run safely on an object
  ''' built by EmptyODInfo.
  ''' </summary>
  Private _userId As String = String.Empty

  Private _name As String = String.Empty
  Private _roleId As String = String.Empty
  Private _transDrv As String = String.Empty
  Private _printDrv As String = String.Empty
  Private _workDrv As String = String.Empty
  Private _lang As String = String.Empty
  Private _suspend As String = String.Empty
  Private _neverLogin As String = String.Empty
  Private _email As String = String.Empty
  Private _emplCode As String = String.Empty
  Private _defaultDashboard As String = String.Empty
  Private _LDAPUserId As String = String.Empty
  Private _isWebUser As String = String.Empty
  Private _windowsLiveAccount As String = String.Empty

#End Region

#Region " Constructor "

  Private Sub New()
   ' prevent direct creation
  End Sub

#End Region

 End Class
