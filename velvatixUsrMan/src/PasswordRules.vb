' Holds the application-wide password policy as one settings row in velvatix_RFMSC, keyed by
' VELVATIX_TB "PAS", an empty VELVATIX_DB and KEY_FIELDS. The individual settings are packed into
' the PSM_DATA column as compressed XML: Build_PSM_DATA writes it before a save and Parse_PSM_DATA
' reads it after a fetch. GetPasswordRules keeps the fetched instance in a shared cache, and Save
' clears that cache so the next read reloads from the database. IsPasswordObeyedRules checks a
' candidate password against the cached policy and gathers one message for each failed rule.
Imports Csla
Imports Csla.Data
Imports Csla.Serialization


Imports System.Data.SqlClient
Imports System.Xml.Linq

Imports velvatix.Helper
Imports velvatix.Helper.Database
Imports velvatix.Helper.StrUtilities
Imports velvatix.Helper.spcExtensions

Imports SysDB = velvatix.Helper.Database
Imports SysU = velvatix.Helper.Utilities

<Serializable()> _
Public Class PasswordRules
    Inherits BusinessBase(Of PasswordRules)
    Implements IGenPartObject

    ' Adding this constant makes it easy to copy and paste 
    ' the class to help you build other business object
    ' Leaving them constant values here rather than
    ' passing in as parameters in the code to avoid mistakes.
    Public Const VELVATIX_TB As String = "PAS"
    Public Const VELVATIX_DB As String = ""

#Region " Business Methods "

    Private _keys As String
    Private _data As String

    ''' <summary>
    ''' Each flag field holds "Y" for on and an empty string for off. The Boolean properties read
    ''' them case-insensitively, so "y" also counts as on.
    ''' </summary>
    Private _donotUseOldPassword As String = String.Empty
    Private _maximumPasswordAge As SmartInt32
    Private _minimumPasswordLength As SmartInt32
    Private _mustHaveUpperCaseLetter As String = String.Empty
    Private _mustHaveLowerCaseLetter As String = String.Empty
    Private _mustHaveNumber As String = String.Empty
    Private _mustHaveSpecialSymbol As String = String.Empty
    Private _changePasswordInTheFirstLogin As String = String.Empty


    ''' <summary>
    ''' Every rule is checked on its own, so all failures are reported together, not only the first.
    ''' Only the minimum length and the four character-class flags are tested here. For example,
    ''' with upper case and number required, "abc1" fails the upper case check but passes the number
    ''' check, giving one message and False.
    ''' </summary>
    Public Shared Function IsPasswordObeyedRules(ByVal newPass As String, ByRef Warning As String) As Boolean

        Dim rules = GetPasswordRules()
        Dim result As Boolean = True
        Dim Msg As New List(Of String)

        ' The length counts the trimmed password, so with a minimum of 8, "  abc  " counts as 3
        ' characters and fails. A minimum of zero or less turns the check off.
        If rules._minimumPasswordLength > 0 AndAlso newPass.Trim.Length < rules._minimumPasswordLength.Int Then
            Msg.Add(String.Format(SatResourceProxy.ResStr("Password minimum length is: {0} characters"), rules._minimumPasswordLength.Int))
            result = False
        End If

        If rules.MustHaveUpperCaseLetter AndAlso Not newPass.Trim.MatchesRegExp("[A-Z]", False) Then
            Msg.Add(SatResourceProxy.ResStr("Password must have a upper case letter A-Z"))
            result = False
        End If

        If rules.MustHaveLowerCaseLetter AndAlso Not newPass.Trim.MatchesRegExp("[a-z]", False) Then
            Msg.Add(SatResourceProxy.ResStr("Password must have a lower case letter a-z"))
            result = False
        End If


        If rules.MustHaveNumber AndAlso Not newPass.Trim.MatchesRegExp("[0-9]", False) Then
            Msg.Add(SatResourceProxy.ResStr("Password must have a number 0-9"))
            result = False
        End If

        ' Only the seven symbols ! @ # $ % & * count as special; other punctuation such as "-" or
        ' "_" does not.
        If rules.MustHaveSpecialSymbol AndAlso Not newPass.Trim.MatchesRegExp("[\@\#\$\%\&\*\!]", False) Then
            Msg.Add(SatResourceProxy.ResStr("Password must have at least one of symbols: ! @ # $ % & *"))
            result = False
        End If

        ' Warning is assigned only when some rule failed. On success it keeps whatever value the
        ' caller passed in.
        If Msg.Count > 0 Then
            Warning = String.Join(Environment.NewLine, Msg.ToArray)
        End If

        Return result

    End Function

    ''' <summary>
    ''' The identity is the constant "PAS", so every instance of this class has the same id.
    ''' </summary>
    Protected Overrides Function GetIdValue() As Object
        Return VELVATIX_TB
    End Function

    Private Sub Parse_PSM_DATA()
        Try
            ' Descendants(...).Value gives the first matching element's text, or Nothing when the
            ' element is missing. Nz then falls back to zero or an empty string, which keeps older
            ' stored XML readable. Any exception, such as undecodable data, is swallowed, and
            ' fields not yet assigned keep their earlier values.
            Dim d As XElement = XElement.Parse(Compressor.Decompress(_data))

            _maximumPasswordAge.Text = d.Descendants("_maximumPasswordAge").Value.Nz(0)
            _minimumPasswordLength.Text = d.Descendants("_minimumPasswordLength").Value.Nz(0)
            _mustHaveUpperCaseLetter = d.Descendants("_mustHaveUpperCaseLetter").Value.Nz(String.Empty)
            _mustHaveLowerCaseLetter = d.Descendants("_mustHaveLowerCaseLetter").Value.Nz(String.Empty)
            _mustHaveNumber = d.Descendants("_mustHaveNumber").Value.Nz(String.Empty)
            _mustHaveSpecialSymbol = d.Descendants("_mustHaveSpecialSymbol").Value.Nz(String.Empty)
            _changePasswordInTheFirstLogin = d.Descendants("_changePasswordInTheFirstLogin").Value.Nz(String.Empty)
            _donotUseOldPassword = d.Descendants("_donotUseOldPassword").Value.Nz(String.Empty)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub Build_PSM_DATA()
        With Me
            ' These element names must match the ones Parse_PSM_DATA reads. Renaming one here
            ' without changing it there would make that setting load as its default.
            Dim x = <SYS>
                        <_maximumPasswordAge><%= _maximumPasswordAge %></_maximumPasswordAge>
                        <_minimumPasswordLength><%= _minimumPasswordLength %></_minimumPasswordLength>
                        <_mustHaveUpperCaseLetter><%= _mustHaveUpperCaseLetter %></_mustHaveUpperCaseLetter>
                        <_mustHaveLowerCaseLetter><%= _mustHaveLowerCaseLetter %></_mustHaveLowerCaseLetter>
                        <_mustHaveNumber><%= _mustHaveNumber %></_mustHaveNumber>
                        <_mustHaveSpecialSymbol><%= _mustHaveSpecialSymbol %></_mustHaveSpecialSymbol>
                        <_changePasswordInTheFirstLogin><%= _changePasswordInTheFirstLogin %></_changePasswordInTheFirstLogin>
                        <_donotUseOldPassword><%= _donotUseOldPassword %></_donotUseOldPassword>
                    </SYS>

            ._data = Compressor.Compress(x.ToString)
        End With
    End Sub

    Public Property DonotUseOldPassword() As Boolean
        Get
            Return _donotUseOldPassword.Equals("Y", StringComparison.OrdinalIgnoreCase)
        End Get
        Set(ByVal value As Boolean)
            ' Returning early when the value is unchanged keeps the object from being marked
            ' dirty, so no needless save happens.
            If DonotUseOldPassword = value Then
                Return
            End If
            ' True is stored as "Y" and False as an empty string, matching the values
            ' Parse_PSM_DATA restores.
            _donotUseOldPassword = If(value, "Y", String.Empty)
            PropertyHasChanged("DonotUseOldPassword")
        End Set
    End Property

    Public Property MaximumPasswordAge() As String
        Get
            Return _maximumPasswordAge.Text
        End Get
        Set(ByVal value As String)
            ' Nothing is turned into an empty string, so assigning Nothing and then an empty
            ' string counts as one change, not two.
            value = value.Nz(String.Empty)
            If _maximumPasswordAge.Text = value Then
                Return
            End If
            _maximumPasswordAge.Text = value
            PropertyHasChanged("MaximumPasswordAge")
        End Set
    End Property
    Public Property MinimumPasswordLength() As String
        Get
            Return _minimumPasswordLength.Text
        End Get
        Set(ByVal value As String)
            value = value.Nz(String.Empty)
            If _minimumPasswordLength.Text = value Then
                Return
            End If
            _minimumPasswordLength.Text = value
            PropertyHasChanged("MinimumPasswordLength")
        End Set
    End Property

    Public Property MustHaveUpperCaseLetter() As Boolean
        Get
            Return _mustHaveUpperCaseLetter.Equals("Y", System.StringComparison.OrdinalIgnoreCase)
        End Get
        Set(ByVal value As Boolean)
            If MustHaveUpperCaseLetter = value Then
                Return
            End If
            _mustHaveUpperCaseLetter = If(value, "Y", String.Empty)
            PropertyHasChanged("MustHaveUpperCaseLetter")
        End Set
    End Property

    Public Property MustHaveLowerCaseLetter() As Boolean
        Get
            Return _mustHaveLowerCaseLetter.Equals("Y", System.StringComparison.OrdinalIgnoreCase)
        End Get
        Set(ByVal value As Boolean)
            If MustHaveLowerCaseLetter = value Then
                Return
            End If
            _mustHaveLowerCaseLetter = If(value, "Y", String.Empty)
            PropertyHasChanged("MustHaveLowerCaseLetter")
        End Set
    End Property

    Public Property MustHaveNumber() As Boolean
        Get
            Return _mustHaveNumber.Equals("Y", System.StringComparison.OrdinalIgnoreCase)
        End Get
        Set(ByVal value As Boolean)
            If MustHaveNumber = value Then
                Return
            End If
            _mustHaveNumber = If(value, "Y", String.Empty)
            PropertyHasChanged("MustHaveNumber")
        End Set
    End Property

    Public Property MustHaveSpecialSymbol() As Boolean
        Get
            Return _mustHaveSpecialSymbol.Equals("Y", System.StringComparison.OrdinalIgnoreCase)
        End Get
        Set(ByVal value As Boolean)
            If MustHaveSpecialSymbol = value Then
                Return
            End If
            _mustHaveSpecialSymbol = If(value, "Y", String.Empty)
            PropertyHasChanged("MustHaveSpecialSymbol")
        End Set
    End Property

    Public Property ChangePasswordInTheFirstLogin() As Boolean
        Get
            Return _changePasswordInTheFirstLogin.Equals("Y", System.StringComparison.OrdinalIgnoreCase)
        End Get
        Set(ByVal value As Boolean)
            If ChangePasswordInTheFirstLogin = value Then
                Return
            End If
            _changePasswordInTheFirstLogin = If(value, "Y", String.Empty)
            PropertyHasChanged("ChangePasswordInTheFirstLogin")
        End Set
    End Property

#End Region
#Region "Shared Cache"

    ' Shared cache is keep per Application 
    Private Shared _cache As PasswordRules = Nothing

    ''' <summary>
    ''' After this, the next GetPasswordRules call fetches a new instance from the database. Callers
    ''' still holding the old instance keep its values.
    ''' </summary>
    Public Shared Sub InvalidateCache()
        _cache = Nothing
    End Sub

#End Region

#Region " Validation Rules "

    Private Sub AddSharedCommonRules()
        ' Add call to shared rules here
    End Sub

    Protected Overrides Sub AddBusinessRules()
        AddSharedCommonRules()

        MyBase.AddBusinessRules()
    End Sub

#End Region

#If Not Silverlight Then

#Region " Factory Methods "

    ' inside a web form ; instead of creating a variable in this manner 
    ' I used a NewBO(dbid) in the webform ; so that this is consistant
    ' with the option items 

    Public Shared Function NewPasswordRules() As PasswordRules

        Return New PasswordRules()

    End Function


    ''' <summary>
    ''' dbId is ignored; this returns the shared cached instance rather than a new one.
    ''' </summary>
    Public Shared Function NewBO(ByVal dbId As String) As PasswordRules
        Return GetPasswordRules()
    End Function


    Public Shared Function GetPasswordRules() As PasswordRules
        ' _cache is a shared variable, certainly this is app level caching
        ' since all users on this app will get to see this 
        If _cache Is Nothing Then
            ' When no row exists, the fetch leaves every flag off, so a missing row means no
            ' character-class rules are enforced.
            _cache = DataPortal.Fetch(Of PasswordRules)(New Criteria)
        End If
        Return _cache
    End Function

    Public Shared Function GetBO() As PasswordRules
        Return GetPasswordRules()
    End Function

    Public Shared Sub DeletePasswordRules(ByVal dbId As String)
    End Sub

    Public Overrides Function Save() As PasswordRules

        ' ApplyEdit commits any pending edit level before the save. MyBase.Save then runs
        ' DataPortal_Insert or DataPortal_Update.
        Me.ApplyEdit()

        Dim retVal = MyBase.Save
        ' The cache is cleared after the save, so the next GetPasswordRules reloads the stored
        ' values.
        InvalidateCache()
        Return retVal

    End Function


#End Region

#Region " Data Access "

    ' This object "PasswordRules" is a cache despite
    ' having its data access methods
    ' because to access it PasswordRules.GetBO() is used

    <Serializable()> _
    Private Class Criteria
    End Class

    <RunLocal()> _
    Private Overloads Sub DataPortal_Create(ByVal criteria As Criteria)

        ' RunLocal keeps creation on the calling side. CheckRules marks required properties as
        ' invalid right away.
        ValidationRules.CheckRules() 'causes any required properties to be marked as invalid

    End Sub


    Private Sub DataPortal_Fetch(ByVal criteria As Criteria)
        Using cn As New SqlConnection(SysDB.LanletecConnection)
            cn.Open()
            Using cm = cn.CreateCommand
                cm.CommandType = CommandType.Text
                cm.CommandText = (<SqlText>SELECT PSM_DATA FROM velvatix_RFMSC WHERE VELVATIX_DB='<%= VELVATIX_DB %>' AND VELVATIX_TB='<%= VELVATIX_TB %>' AND KEY_FIELDS=@KEY_FIELDS </SqlText>.Value).Trim
                ' While _keys is Nothing the parameter binds an empty string, which is the same
                ' key that Exists tests literally.
                cm.Parameters.AddWithValue("@KEY_FIELDS", If(_keys, String.Empty))


                Using sdr As New SafeDataReader(cm.ExecuteReader)
                    ' Only the first matching row is read; if there is no row, the fields keep
                    ' their defaults.
                    If sdr.Read() Then
                        _data = sdr.GetString("PSM_DATA")
                        Parse_PSM_DATA()
                    End If
                End Using
            End Using
        End Using

    End Sub


    Protected Overrides Sub DataPortal_Insert()
        ' The shared lock makes saves from this process run one at a time against the stored
        ' procedure.
        SyncLock _lockObj
            Using cn As New SqlConnection(SysDB.LanletecConnection)
                cn.Open()
                Using cm = cn.CreateCommand
                    cm.CommandType = CommandType.StoredProcedure
                    cm.CommandText = "velvatix_RFMSC_InsertUpdate"
                    AddInsertParameters(cm)
                    cm.ExecuteNonQuery()
                End Using
            End Using
        End SyncLock
    End Sub

    Private Shared _lockObj As New Object
    Private Sub AddInsertParameters(ByVal cm As SqlCommand)
        ' The XML is rebuilt first so that @PSM_DATA carries the current property values and not
        ' the ones loaded at fetch time.
        Build_PSM_DATA()

        cm.Parameters.AddWithValue("@VELVATIX_DB", String.Empty)
        cm.Parameters.AddWithValue("@VELVATIX_TB", VELVATIX_TB)
        cm.Parameters.AddWithValue("@KEY_FIELDS", If(_keys, String.Empty))
        cm.Parameters.AddWithValue("@LOOKUP", String.Empty)
        cm.Parameters.AddWithValue("@UPDATED", Today.ToSunDate)
        cm.Parameters.AddWithValue("@PSM_DATA", _data)

    End Sub

    Protected Overrides Sub DataPortal_Update()
        ' Inserts and updates both go through the same stored procedure with the same parameters.
        DataPortal_Insert()
    End Sub

    Protected Overrides Sub DataPortal_DeleteSelf()
        ' The object deletes itself through the same key-based DELETE that a criteria delete uses.
        DataPortal_Delete(New Criteria())
    End Sub


    Private Sub DataPortal_Delete(ByVal criteria As Criteria)
        Using cn As New SqlConnection(SysDB.LanletecConnection)
            cn.Open()
            Using cm = cn.CreateCommand
                cm.CommandType = CommandType.Text
                cm.CommandText = (<SqlText>DELETE FROM velvatix_RFMSC WHERE VELVATIX_DB='<%= VELVATIX_DB %>' AND VELVATIX_TB='<%= VELVATIX_TB %>' AND KEY_FIELDS=@KEY_FIELDS </SqlText>.Value).Trim
                cm.Parameters.AddWithValue("@KEY_FIELDS", If(_keys, String.Empty))
                cm.ExecuteNonQuery()
            End Using
        End Using
    End Sub

#Region "Exists"
    Public Shared Function Exists() As Boolean
        Using cn As New SqlConnection(SysDB.LanletecConnection)
            cn.Open()
            Using cm = cn.CreateCommand
                cm.CommandType = CommandType.Text
                cm.CommandText = <script>
                              SELECT count(*) from velvatix_RFMSC where VELVATIX_DB='<%= VELVATIX_DB %>' AND VELVATIX_TB='<%= VELVATIX_TB %>' AND KEY_FIELDS=''
                          </script>.Value
                Dim c As Object = cm.ExecuteScalar
                ' DNz turns a null scalar into 0, so Exists is False when no settings row is
                ' stored.
                Return (DNz(c, 0).ToInteger > 0)
            End Using
        End Using

    End Function

#End Region

#End Region

#End If


    Public Function CloneBO(ByVal newId As String) As Object Implements Helper.IGenPartObject.CloneBO
        ' newId is ignored and the same instance is returned, so changes made to the "clone" also
        ' change the original.
        Return Me
    End Function

    Public Function GetBO(ByVal id As String) As Object Implements Helper.IGenPartObject.GetBO
        Return GetPasswordRules()
    End Function

    Public Function myCommands() As String() Implements Helper.IGenPartObject.myCommands
        ' The only command offered for this object is "Amend".
        Dim list(0) As String
        list(0) = "Amend"
        Return list
    End Function

    Public Function myFullName() As String Implements Helper.IGenPartObject.myFullName
        Return Me.GetType.ToString
    End Function

    Public Function myName() As String Implements Helper.IGenPartObject.myName
        Return Me.GetType.ToString.Leaf
    End Function

    Public Function myQueryList() As System.Collections.IList Implements Helper.IGenPartObject.myQueryList
        Return Nothing
    End Function
End Class
