#If Not velvatixPortable Then

Imports Csla
Imports Csla.Web
Imports Csla.Security
Imports Csla.Data
Imports System.Security.Principal
Imports System.IO
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Data.SqlClient
Imports velvatix.Helper
Imports velvatix.Helper.Context
Imports velvatix.Helper.StrUtilities
Imports velvatix.Helper.SatResourceProxy
Imports System.Text.RegularExpressions
Imports velvatix.Helper.velvatixUsrMan

''' <summary>
''' Identity object handed out as the caller's IIdentity. Each shared factory builds it from a
''' different credential source: the database, OpenLDAP, Active Directory, a Google account, a mail
''' server, a Windows Live account or an employee code. Only the database path (DataPortal_Fetch)
''' adds to the role list, so identities from the other sources carry no roles.
''' </summary>
<Serializable()> _
Friend Class velvatixIdentity
    Inherits Csla.ReadOnlyBase(Of velvatixIdentity)
    Implements System.Security.Principal.IIdentity

#Region " Public Members "

#Region " Identity "

    ''' <summary>
    ''' Profile fields that only some factories fill: the directory logins set employee code, email
    ''' and group, and the Google, mail and Windows Live logins set email. They start as empty
    ''' strings, so a path that skips them leaves no Nothing values behind.
    ''' </summary>
    Private _employeeCode As String = String.Empty
    Private _email As String = String.Empty
    Private _group As String = String.Empty

    ''' <summary>
    ''' Application user ID. Name and GetIdValue both report it, so every factory that returns an
    ''' authenticated identity sets it.
    ''' </summary>
    Private _userID As String = String.Empty

    ''' <summary>
    ''' Stays empty except after a successful database fetch, which adds exactly one trimmed
    ''' ROLE_ID.
    ''' </summary>
    Private _Roles As New List(Of String)()
    ''' <summary>
    ''' Defaults to False, so any instance that no factory marks as authenticated reports itself as
    ''' unauthenticated.
    ''' </summary>
    Private _IsAuthenticated As Boolean

    ''' <summary>
    ''' Supplies the user ID to CSLA as this object's identity value.
    ''' </summary>
    Protected Overrides Function GetIdValue() As Object
        Return _userID
    End Function

    ''' <summary>
    ''' Exact, case-sensitive List.Contains lookup. Only DataPortal_Fetch adds roles, so this
    ''' returns False for identities from the shortcut, directory, Google, mail and Windows Live
    ''' paths.
    ''' </summary>
    Friend Function IsInRole(ByVal role As String) As Boolean
        Return _Roles.Contains(role)
    End Function

    Public ReadOnly Property AuthenticationType() As String Implements System.Security.Principal.IIdentity.AuthenticationType
        Get
            ' Fixed value, returned unchanged whichever factory built the identity.
            Return "Csla"
        End Get
    End Property

    Public ReadOnly Property IsAuthenticated() As Boolean Implements System.Security.Principal.IIdentity.IsAuthenticated
        Get
            Return _IsAuthenticated
        End Get
    End Property

    ''' <summary>
    ''' Holds the display name worked out by the directory, Google, mail and Windows Live factories.
    ''' The Name property below reports _userID rather than this field.
    ''' </summary>
    Private _Name As String = ""
    Public ReadOnly Property Name() As String Implements System.Security.Principal.IIdentity.Name
        Get
            Return _userID
        End Get
    End Property

    ''' <summary>
    ''' Returns a fresh instance with no user ID, no roles and IsAuthenticated False, for callers
    ''' that need an anonymous identity.
    ''' </summary>
    Friend Shared Function UnauthenticatedIdentity() As velvatixIdentity

        Return New velvatixIdentity()

    End Function

    ''' <summary>
    ''' Database login. A wrong password does not throw here: the returned identity simply has
    ''' IsAuthenticated False, so callers must check that flag.
    ''' </summary>
    Public Shared Function GetIdentity(ByVal username As String, ByVal password As String) As velvatixIdentity

        ' Shortcut taken only when the username is exactly "VELVATIX", the password equals the
        ' SuperUserPassword app setting, and ExistsSuperUser is False. ExistsSuperUser comes last
        ' in the AndAlso chain, so the database is queried only after the first two tests pass.
        If username = "VELVATIX" AndAlso String.Equals(password, System.Configuration.ConfigurationManager.AppSettings("SuperUserPassword")) AndAlso Not ExistsSuperUser() Then
            Dim velvatixId As New velvatixIdentity
            velvatixId._userID = "VELVATIX"
            velvatixId._IsAuthenticated = True
            Return velvatixId
        Else
            ' DataPortal.Fetch creates the instance through the private constructor and runs
            ' DataPortal_Fetch with this Criteria, possibly on an application server. The
            ' credentials therefore travel inside the serializable Criteria.
            Return DataPortal.Fetch(Of velvatixIdentity)(New Criteria(username, password))
        End If

    End Function

    ''' <summary>
    ''' OpenLDAP login. It binds with the supplied DN and password, then fills the identity from the
    ''' attributes of the entry found. When AuthenticateUserOpenLDAP returns False it throws, and it
    ''' applies the same shortcut as GetIdentity first.
    ''' </summary>
    Public Shared Function GetIdentityOpenLDAP(ByVal username As String, ByVal password As String, ByVal Path As String) As velvatixIdentity

        If username = "VELVATIX" AndAlso String.Equals(password, System.Configuration.ConfigurationManager.AppSettings("SuperUserPassword")) AndAlso Not ExistsSuperUser() Then
            Dim velvatixId As New velvatixIdentity
            velvatixId._userID = "VELVATIX"
            velvatixId._IsAuthenticated = True
            Return velvatixId
        End If

        Dim mappedUserId As String
        Dim Searchresult As System.DirectoryServices.SearchResult = Nothing
        If AuthenticateUserOpenLDAP(Path, username, password, Searchresult) Then
            Dim velvatixId As New velvatixIdentity
            ' Takes the text after "cn=" up to the next comma. For example,
            ' "cn=user1,ou=staff,dc=example" gives "user1". A username without "cn=" yields an
            ' empty string.
            velvatixId._Name = Regex.Match(username, "(?<=cn\=)[^,]+").Value
            With Searchresult.GetDirectoryEntry.Properties
                ' If the entry has this ID attribute, its value becomes the user ID. Otherwise the
                ' cn-derived name is looked up in the mapping table's LDAP column. In both cases
                ' Nz is given "WEB" as the alternative value.
                If .Contains("PhoebusID") Then
                    velvatixId._userID = Nz(CStr(Searchresult.GetDirectoryEntry.Properties("PhoebusID").Value), "WEB")
                Else
                    mappedUserId = UserMapping.GetUserId(velvatixId._Name)
                    velvatixId._userID = Nz(mappedUserId, "WEB")
                End If
                ' The chosen ID must equal the first five INS_KEY characters of some record before
                ' the identity is completed. A missing match is passed to SecurityStop together
                ' with the original login string.
                If Not MappedUserCheck.Exists(velvatixId._userID) Then
                    ExceptionThower.SecurityStop("Cannot find a Phoebus user, associated with the login '{0}'. Please contact Phoebus Admin", username)
                End If
                ' The name is recomputed after the ID is settled, so a UserName attribute
                ' overrides the cn-derived name used for the mapping lookup.
                If .Contains("UserName") Then
                    velvatixId._Name = Nz(CStr(Searchresult.GetDirectoryEntry.Properties("UserName").Value), Regex.Match(username, "(?<=cn\=)[^,]+").Value)
                Else
                    velvatixId._Name = Regex.Match(username, "(?<=cn\=)[^,]+").Value
                End If
                ' Optional attributes. Any that are absent leave the empty-string defaults in
                ' place.
                If .Contains("EmployeeCode") Then velvatixId._employeeCode = Nz(CStr(Searchresult.GetDirectoryEntry.Properties("EmployeeCode").Value), String.Empty)
                If .Contains("Email") Then velvatixId._email = Nz(CStr(Searchresult.GetDirectoryEntry.Properties("Email").Value), String.Empty)
                If .Contains("UserGroup") Then velvatixId._group = Nz(CStr(Searchresult.GetDirectoryEntry.Properties("UserGroup").Value), String.Empty)
            End With
            velvatixId._IsAuthenticated = True
            Return velvatixId
        Else
            ' Reached when AuthenticateUserOpenLDAP returns False, for example for an empty
            ' password or an empty search.
            Throw New Exception("Can not login. check your Open LDAP login account")
        End If
    End Function

    ''' <summary>
    ''' Binds to path with the DN and password (ServerBind) and runs an unfiltered FindOne. Success
    ''' means the search returned an entry, which is handed back through pSearchResult for attribute
    ''' reading. Exceptions from the bind or the search are not caught here.
    ''' </summary>
    Public Shared Function AuthenticateUserOpenLDAP(ByVal path As String, ByVal user As [String], ByVal pass As [String], ByRef pSearchResult As System.DirectoryServices.SearchResult) As Boolean
        ' Cleared first, so when this returns False the caller never holds a result from an
        ' earlier call.
        pSearchResult = Nothing
        ' An empty password is rejected before any bind, because LDAP servers commonly accept an
        ' empty-password simple bind as unauthenticated, and that bind would otherwise count as
        ' success.
        If String.IsNullOrEmpty(pass) Then Return False
        Dim directoryEntry As New System.DirectoryServices.DirectoryEntry(path, user, pass, System.DirectoryServices.AuthenticationTypes.ServerBind)
        Dim ds As New System.DirectoryServices.DirectorySearcher(directoryEntry)
        Dim searchResult As System.DirectoryServices.SearchResult
        searchResult = ds.FindOne()
        pSearchResult = searchResult
        Return searchResult IsNot Nothing
    End Function


    Public Shared Function GetIdentityAD(ByVal username As String, ByVal password As String, ByVal domain As String, ByVal _path As String) As velvatixIdentity

        If username = "VELVATIX" AndAlso String.Equals(password, System.Configuration.ConfigurationManager.AppSettings("SuperUserPassword")) AndAlso Not ExistsSuperUser() Then
            Dim velvatixId As New velvatixIdentity
            velvatixId._userID = "VELVATIX"
            velvatixId._IsAuthenticated = True
            Return velvatixId
        End If
        Dim domainPath As String = domain & "\" & username
        Dim dirEntry As System.DirectoryServices.DirectoryEntry = New System.DirectoryServices.DirectoryEntry(_path, domainPath, password)
        Dim mappedUserId As String
        Dim Searchresult As System.DirectoryServices.SearchResult = Nothing
        If AuthenticateUserAD(domain, username, password, _path, Searchresult) Then
            Dim velvatixId As New velvatixIdentity
            velvatixId._Name = System.Text.RegularExpressions.Regex.Match(username, "[^\\]+", System.Text.RegularExpressions.RegexOptions.RightToLeft).Value
            With Searchresult.GetDirectoryEntry.Properties
                ' Same ID precedence as the OpenLDAP path: the directory's ID attribute first,
                ' then the mapping table keyed by the derived name, with "WEB" given to Nz as the
                ' alternative.
                If .Contains("PhoebusID") Then
                    velvatixId._userID = Nz(CStr(Searchresult.GetDirectoryEntry.Properties("PhoebusID").Value), "WEB")
                Else
                    mappedUserId = UserMapping.GetUserId(velvatixId._Name)
                    velvatixId._userID = Nz(mappedUserId, "WEB")
                End If
                ' The existence check runs before any profile field is read, so an unmapped login
                ' stops here with its original username in the message.
                If Not MappedUserCheck.Exists(velvatixId._userID) Then ExceptionThower.SecurityStop("Cannot find a Phoebus user, associated with the login '{0}'. Please contact Phoebus Admin", username)
                If .Contains("UserName") Then
                    velvatixId._Name = Nz(CStr(Searchresult.GetDirectoryEntry.Properties("UserName").Value), System.Text.RegularExpressions.Regex.Match(username, "[^\\]+", System.Text.RegularExpressions.RegexOptions.RightToLeft).Value)
                Else
                    velvatixId._Name = System.Text.RegularExpressions.Regex.Match(username, "[^\\]+", System.Text.RegularExpressions.RegexOptions.RightToLeft).Value
                End If
                If .Contains("EmployeeCode") Then velvatixId._employeeCode = Nz(CStr(Searchresult.GetDirectoryEntry.Properties("EmployeeCode").Value), String.Empty)
                If .Contains("Email") Then velvatixId._email = Nz(CStr(Searchresult.GetDirectoryEntry.Properties("Email").Value), String.Empty)
                If .Contains("UserGroup") Then velvatixId._group = Nz(CStr(Searchresult.GetDirectoryEntry.Properties("UserGroup").Value), String.Empty)
            End With
            velvatixId._IsAuthenticated = True
            Return velvatixId
        Else
            ' Reached when AuthenticateUserAD returns False, either for an empty password or when
            ' no account matches. Errors raised inside it propagate instead of reaching this line.
            Throw New Exception("Can not login. check you Active Directory login account")
        End If

    End Function


    Public Shared Function AuthenticateUserAD(ByVal domain As String, ByVal username As String, ByVal pass As String, ByVal _path As String, ByRef pSearchResult As System.DirectoryServices.SearchResult) As Boolean
        ' On an empty password pSearchResult is left untouched, so callers must initialise it
        ' themselves, as GetIdentityAD does with Nothing.
        If String.IsNullOrEmpty(pass) Then Return False
        Dim domainPath As String = domain & "\" & username
        Dim dirEntry As System.DirectoryServices.DirectoryEntry = New System.DirectoryServices.DirectoryEntry(_path, domainPath, pass)
        Dim srch As System.DirectoryServices.DirectorySearcher
        Dim rs As System.DirectoryServices.SearchResult

        Try

            srch = New System.DirectoryServices.DirectorySearcher(dirEntry)
            ' The username is escaped so that filter-significant characters are matched literally.
            ' For example, "a*b" produces "(SAMAccountName=a\2ab)" instead of a wildcard search.
            srch.Filter = "(SAMAccountName=" & EscapeLdapFilterValue(username) & ")"
            ' Only cn is loaded into the result. GetIdentityAD reads the other attributes through
            ' GetDirectoryEntry.
            srch.PropertiesToLoad.Add("cn")
            rs = srch.FindOne()
            pSearchResult = rs
            If rs Is Nothing Then Return False
        Catch ex As Exception
            Throw New Exception("Error authenticating user. " + ex.Message)
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Replaces backslash, asterisk, both parentheses and NUL with a backslash and two hex digits,
    ''' and copies every other character. For example, "(x)\" becomes "\28x\29\5c". Nothing or an
    ''' empty string is returned unchanged.
    ''' </summary>
    Private Shared Function EscapeLdapFilterValue(ByVal value As String) As String
        If String.IsNullOrEmpty(value) Then Return value
        Dim sb As New System.Text.StringBuilder()
        For Each c As Char In value
            Select Case c
                Case "\"c
                    sb.Append("\5c")
                Case "*"c
                    sb.Append("\2a")
                Case "("c
                    sb.Append("\28")
                Case ")"c
                    sb.Append("\29")
                Case ChrW(0)
                    sb.Append("\00")
                Case Else
                    sb.Append(c)
            End Select
        Next
        Return sb.ToString()
    End Function


    ''' <summary>
    ''' Google account login. It maps the address to a user ID, using "GMA" as the Nz alternative,
    ''' and checks that the ID exists. Only then does it test the password, by sending a notice mail
    ''' through the GMail SMTP proxy with those credentials.
    ''' </summary>
    Public Shared Function GetIdentityGoogleAccount(ByVal username As String, ByVal password As String) As velvatixIdentity
        Dim mappedUserId As String = UserMapping.GetUserId(username)
        mappedUserId = Nz(mappedUserId, "GMA")
        ' This check runs before the credentials are tested, so an unmapped address gets the
        ' SecurityStop message even when its password is wrong.
        If Not MappedUserCheck.Exists(mappedUserId) Then ExceptionThower.SecurityStop("Cannot find a Phoebus user, associated with the login '{0}'. Please contact Phoebus Admin", username)
        If AuthenticateUserGoogleAccount(username, password, mappedUserId) Then
            Dim velvatixId As New velvatixIdentity
            ' The address serves as both the display name and the email.
            velvatixId._Name = username
            velvatixId._userID = mappedUserId
            velvatixId._email = username
            velvatixId._IsAuthenticated = True
            Return velvatixId
        Else
            Throw New Exception("Can not login. check your google account")
        End If
    End Function

    ''' <summary>
    ''' No password is checked in this method, so only the mapping lookup and the existence check
    ''' can stop the login. Unlike the other mappings there is no Nz alternative: whatever the
    ''' lookup returns goes straight to MappedUserCheck.
    ''' </summary>
    Public Shared Function GetIdentityWindowsLiveAccount(ByVal wl_account As WindowsLiveAccount) As velvatixIdentity
        Dim mappedUserId As String = UserMapping.GetUserIdByWindowsLiveAccount(wl_account.GetAccount)
        If Not MappedUserCheck.Exists(mappedUserId) Then
            ExceptionThower.SecurityStop("Cannot find a Phoebus user, associated with the windows live account '{0}'. Please contact Phoebus Admin", wl_account.GetAccount())
        End If
        Dim velvatixId As New velvatixIdentity
        ' The name is left empty when the account carries none.
        If Not String.IsNullOrEmpty(wl_account.name) Then velvatixId._Name = wl_account.name
        velvatixId._userID = mappedUserId
        velvatixId._email = wl_account.GetAccount
        velvatixId._IsAuthenticated = True
        Return velvatixId
    End Function

    ''' <summary>
    ''' Mail-server login. It follows the Google path but uses the given SMTP server, port and SSL
    ''' flag, and it sends the notice to _acknowledgementEmail. "GMA" is again the Nz alternative
    ''' for the mapped ID.
    ''' </summary>
    Public Shared Function GetIdentityMailAccount(ByVal username As String, ByVal password As String, ByVal mailserver As String, ByVal port As Integer, ByVal ssl As Boolean, ByVal _acknowledgementEmail As String) As velvatixIdentity
        Dim mappedUserId As String = UserMapping.GetUserIdByMailAccount(username)
        mappedUserId = Nz(mappedUserId, "GMA")

        If Not MappedUserCheck.Exists(mappedUserId) Then ExceptionThower.SecurityStop("Cannot find a Phoebus user, associated with the login '{0}'. Please contact Phoebus Admin", username)
        If AuthenticateUserMailAccount(username, password, mappedUserId, mailserver, port, ssl, _acknowledgementEmail) Then
            Dim velvatixId As New velvatixIdentity
            velvatixId._Name = username
            velvatixId._userID = mappedUserId
            velvatixId._email = username
            velvatixId._IsAuthenticated = True
            Return velvatixId
        Else
            Throw New Exception(ResStr("Cannot login. check your mail account"))
        End If
    End Function


#Region " Private Method"

    ''' <summary>
    ''' Login succeeds exactly when the SMTP send reports True. The mail goes from the user to a
    ''' fixed notice address, and its body records the default database, the machine name, the
    ''' current time and the mapped user ID.
    ''' </summary>
    Private Shared Function AuthenticateUserGoogleAccount(ByVal username As String, ByVal password As String, ByVal mappedUserId As String) As Boolean

        Dim gmailSmtpProxy As Mail.SMTPProxy = Mail.SMTPProxy.GetGMailProxy(username, password)
        Dim emailUser As String
        Dim emailBody As String

        emailUser = username
        emailBody = String.Format("Client login to Phoebus server {0} from {1} at {2:yyyy-MM-dd HH:mm:ss} as user id {3} ",
            Database.DefaultDB,
            My.Computer.Name,
            Now, mappedUserId)

        If gmailSmtpProxy.Send(emailUser, "login-notice@mailhost.example", emailUser + " login", emailBody, Guid.Empty.ToString) Then
            Return True
        Else
            Return False
        End If
    End Function

    Private Shared Function AuthenticateUserMailAccount(ByVal username As String, ByVal password As String, ByVal mappedUserId As String, ByVal mailserver As String, ByVal port As Integer, ByVal ssl As Boolean, ByVal _acknowledgementEmail As String) As Boolean

        ' The user's own address and password are the SMTP credentials, so a successful send is
        ' what proves the password.
        Dim mailServerSmtpProxy As Mail.SMTPProxy = Mail.SMTPProxy.GetSMTPProxy(mailserver, port, username, password, ssl, True)
        Dim emailUser As String
        Dim emailBody As String
        Dim emailClient As String

        emailUser = username
        emailClient = My.Computer.Name
        ' For web clients with a referrer, the referring URL replaces the machine name in the
        ' body, so the notice names the page the login came from.
        If velvatixContext.IsWebClient AndAlso System.Web.HttpContext.Current.Request.UrlReferrer IsNot Nothing Then emailClient = System.Web.HttpContext.Current.Request.UrlReferrer.ToString
        emailBody = String.Format("Client login to Phoebus server {0} from {1} at {2:yyyy-MM-dd HH:mm:ss} as user id {3} ",
            Database.DefaultDB,
            emailClient,
            Now, mappedUserId)

        If Not _acknowledgementEmail.MatchesRegExp(".+@.+\..+", True) Then _acknowledgementEmail = username

        If mailServerSmtpProxy.Send(emailUser, _acknowledgementEmail, emailUser + " login", emailBody, Guid.Empty.ToString) Then
            Return True
        Else
            Return False
        End If

    End Function

#End Region

    ''' <summary>
    ''' Employee-code login. It maps the code to a user ID, checks that the ID exists, then runs the
    ''' ordinary database login with the mapped ID in place of the code. The newer password hash is
    ''' therefore computed from the mapped ID plus the password.
    ''' </summary>
    Public Shared Function GetIdentityByEmplCode(ByVal username As String, ByVal password As String) As velvatixIdentity
        Dim mappedUserId As String = UserMapping.GetUserIdByEmplCode(username)
        If Not MappedUserCheck.Exists(mappedUserId) Then ExceptionThower.SecurityStop("Cannot find a Phoebus user, associated with employee code '{0}'. Please contact Phoebus Admin", username)
        ' This path also passes through GetIdentity's shortcut test, so a mapped ID of "VELVATIX"
        ' is treated the same way as a typed one.
        Return GetIdentity(mappedUserId, password)
    End Function


#End Region

#End Region

#Region " Private Constructor "

    ''' <summary>
    ''' Callers must use the factories. CSLA's DataPortal still creates instances itself for Fetch.
    ''' </summary>
    Private Sub New()
        ' use factory methods and make this Private
    End Sub


#End Region

    ''' <summary>
    ''' Runs SuperUserCheck through the data portal, which costs one database round trip per call.
    ''' </summary>
    Private Shared Function ExistsSuperUser() As Boolean

        Return SuperUserCheck.Exists()

    End Function

#Region " Osolete "

    ''' <summary>
    ''' Runs under the data portal. It looks up a record by user ID and hashed password. On a hit it
    ''' sets the ID, the authenticated flag and one role, then logs the login. On a miss, or for a
    ''' suspended or closed account, it leaves IsAuthenticated False and logs the failure.
    ''' </summary>
    Private Sub DataPortal_Fetch(ByVal criteria As Criteria)

        Using cn As New SqlConnection(Database.PhoebusConnection)
            cn.Open()
            ' The running application's version fields choose the stored layout to check. The
            ' first branch compares a 30-character hash of the password alone at character 200.
            ' The second compares a 50-character hash of user ID plus password at character 432
            ' and also reads a flag at character 300.
            If My.Application.Info.Version.Minor = 4 AndAlso My.Application.Info.Version.MinorRevision < 37 Then
                'OBSOLETE to be removed when Version 4.37 is released
                Using cm As SqlCommand = cn.CreateCommand
                    Dim sql As String = <Script> 
SELECT 	substring([INS_KEY],1,5) as USER_ID, substring([SUN_DATA],107,5) as ROLE_ID FROM [dbo].[SSINSTAL]
WHERE substring([INS_KEY],1,5) = @user AND substring([SUN_DATA],200,30) = @pw AND [INS_TB] = 'POD'
                              </Script>.Value
                    cm.CommandText = sql
                    cm.CommandType = CommandType.Text
                    ' Only the first five characters of INS_KEY are compared, so the user ID must
                    ' equal exactly what is stored in that five-character slot.
                    cm.Parameters.AddWithValue("@user", criteria.UserID)
                    ' FitRight sizes the hash to 30 characters with a space as filler so it can
                    ' equal the fixed-width substring compared in the query.
                    Dim pwhash As String = StrUtilities.FitRight(velvatixHash.Hash(criteria.Password), 30, " "c)
                    cm.Parameters.AddWithValue("@pw", pwhash)

                    Using dr As New SafeDataReader(cm.ExecuteReader)
                        If dr.Read Then
                            _userID = dr.GetString("USER_ID").Trim
                            _IsAuthenticated = True
                            _Roles.Add(Trim(dr.GetString("ROLE_ID")))
                            ' Each login outcome is logged and flushed at once, so the entry is
                            ' written even if the caller fails afterwards.
                            TextLogger.Log(String.Format("User {0} Login @ {1:dd-MMM-yyyy hh:mm:ss}", _userID, Now))
                            TextLogger.Flush()
                        Else
                            TextLogger.Log("User {0} failed to login @ {1:dd-MMM-yyyy hh:mm:ss}", criteria.UserID, Now)
                            TextLogger.Flush()
                            ' Explicitly reset so a failed fetch leaves an empty ID, no roles and
                            ' IsAuthenticated False.
                            _userID = ""
                            _IsAuthenticated = False
                            _Roles.Clear()
                        End If
                    End Using
                End Using
            Else
                Using cm As SqlCommand = cn.CreateCommand
                    Dim sql As String = <Script> 
SELECT 	substring([INS_KEY],1,5) as USER_ID, substring([SUN_DATA],107,5) as ROLE_ID, substring([SUN_DATA],300,1) as SUSPEND FROM [dbo].[SSINSTAL]
WHERE substring([INS_KEY],1,5) = @user AND substring([SUN_DATA],432,50) = @pw AND [INS_TB] = 'POD'
                              </Script>.Value
                    cm.CommandText = sql
                    cm.CommandType = CommandType.Text
                    cm.Parameters.AddWithValue("@user", criteria.UserID)
                    ' The user ID is prefixed to the password before hashing, so the same password
                    ' gives different hashes for different users. The lookup therefore depends on
                    ' the exact user ID text supplied, which is also why the employee-code path
                    ' passes the mapped ID.
                    Dim pwhash As String = StrUtilities.FitRight(velvatixHash.Hash(criteria.UserID + criteria.Password), 50, " "c)
                    cm.Parameters.AddWithValue("@pw", pwhash)
                    Using dr As New SafeDataReader(cm.ExecuteReader)
                        If dr.Read Then
                            ' The flag is trimmed and upper-cased, so "s" or " S" also count as
                            ' suspended. Any other value, including blank, lets the login proceed.
                            Dim suspendState As String = dr.GetString("SUSPEND").Trim.ToUpper
                            If suspendState.Equals("S") Then
                                TextLogger.Log("User {0} failed to login @ {1:dd-MMM-yyyy hh:mm:ss}. User account has been suspended", criteria.UserID, Now)
                                TextLogger.Flush()
                                _IsAuthenticated = False
                                _Roles.Clear()
                            ElseIf suspendState.Equals("C") Then
                                TextLogger.Log("User {0} failed to login @ {1:dd-MMM-yyyy hh:mm:ss}. User account has been closed", criteria.UserID, Now)
                                TextLogger.Flush()
                                _IsAuthenticated = False
                                _Roles.Clear()
                            Else
                                ' The ID is read back from the matched record and trimmed, rather
                                ' than copied from the criteria.
                                _userID = dr.GetString("USER_ID").Trim
                                _IsAuthenticated = True
                                _Roles.Add(Trim(dr.GetString("ROLE_ID")))
                                TextLogger.Log(String.Format("User {0} Login @ {1:dd-MMM-yyyy hh:mm:ss}", _userID, Now))
                                TextLogger.Flush()
                            End If
                        Else
                            TextLogger.Log("User {0} failed to login @ {1:dd-MMM-yyyy hh:mm:ss}", criteria.UserID, Now)
                            TextLogger.Flush()
                            _userID = ""
                            _IsAuthenticated = False
                            _Roles.Clear()
                        End If
                    End Using
                End Using
            End If
        End Using

    End Sub

    ''' <summary>
    ''' Serializable because DataPortal may send it to a remote server. It carries the plain
    ''' password with it.
    ''' </summary>
    <Serializable()> _
    Private Class Criteria
        Private _userID As String
        Private _Password As String

        Public ReadOnly Property UserID() As String
            Get
                Return _userID
            End Get
        End Property

        Public ReadOnly Property Password() As String
            Get
                Return _Password
            End Get
        End Property

        Public Sub New(ByVal username As String, ByVal password As String)
            _userID = username
            _Password = password
        End Sub

    End Class
#End Region

    ''' <summary>
    ''' Command object that counts POD records whose first five INS_KEY characters equal the literal
    ''' "VELVATIX" parameter. Result is True when the count is above zero.
    ''' </summary>
    <Serializable()> _
    Private Class SuperUserCheck
        Inherits CommandBase
        Private mResult As Boolean
        Public ReadOnly Property Result() As Boolean
            Get
                Return mResult
            End Get
        End Property

        Public Shared Function Exists() As Boolean
            Dim cmd As New SuperUserCheck
            ' Reassigned because DataPortal.Execute returns the command object that actually ran,
            ' which may be a copy coming back from a server. Reading Result from the original
            ' instance could miss the value set in DataPortal_Execute.
            cmd = DataPortal.Execute(Of SuperUserCheck)(cmd)
            Return cmd.Result
        End Function

        Private Sub New()
            'must be private
        End Sub

        Protected Overrides Sub DataPortal_Execute()
            Using cn As New SqlConnection(Database.PhoebusConnection)
                cn.Open()
                Using cm As SqlCommand = cn.CreateCommand
                    Dim sql As String = <Script> 
SELECT count([INS_KEY]) FROM [dbo].[SSINSTAL] WHERE substring([INS_KEY],1,5) = @user AND [INS_TB] = 'POD' </Script>.Value
                    cm.CommandText = sql
                    cm.CommandType = CommandType.Text
                    cm.Parameters.AddWithValue("@user", "VELVATIX")
                    mResult = CType(cm.ExecuteScalar, Integer) > 0
                End Using
            End Using
        End Sub
    End Class

    ''' <summary>
    ''' Command object that turns an alternate login key (employee code, mail address, LDAP name or
    ''' Windows Live account) into a user ID. Each shared factory sets exactly one key field before
    ''' executing.
    ''' </summary>
    <Serializable()> _
    Private Class UserMapping
        Inherits CommandBase

        Private _mailId As String = String.Empty
        Private _Ldap_Id As String = String.Empty
        Private _emplCode As String = String.Empty
        Private _windowsLiveAccount As String = String.Empty

        Private mResult As String = String.Empty
        Public Shared Function GetUserId(ByVal LDAP_Id As String) As String
            Dim cmd As New UserMapping
            cmd._Ldap_Id = LDAP_Id
            cmd = DataPortal.Execute(Of UserMapping)(cmd)
            Return cmd.mResult
        End Function

        Public Shared Function GetUserIdByMailAccount(ByVal mailAccount As String) As String
            Dim cmd As New UserMapping
            cmd._mailId = mailAccount
            cmd = DataPortal.Execute(Of UserMapping)(cmd)
            Return cmd.mResult
        End Function

        Public Shared Function GetUserIdByEmplCode(ByVal EmplCode As String) As String
            Dim cmd As New UserMapping
            cmd._emplCode = EmplCode
            cmd = DataPortal.Execute(Of UserMapping)(cmd)
            Return cmd.mResult
        End Function

        Public Shared Function GetUserIdByWindowsLiveAccount(ByVal WindowsLiveAccount As String) As String
            Dim cmd As New UserMapping
            cmd._windowsLiveAccount = WindowsLiveAccount
            cmd = DataPortal.Execute(Of UserMapping)(cmd)
            Return cmd.mResult
        End Function

        Private Sub New()
            'must be private
        End Sub

        ''' <summary>
        ''' Only the first non-empty key is used, in the order employee code, mail, LDAP, then
        ''' Windows Live. If a factory is given an empty key, execution falls through to the Windows
        ''' Live query with an empty parameter. Applying rtrim to the substrings lets space-padded
        ''' stored values equal untrimmed parameters.
        ''' </summary>
        Protected Overrides Sub DataPortal_Execute()
            Using cn As New SqlConnection(Database.PhoebusConnection)
                cn.Open()
                Using cm As SqlCommand = cn.CreateCommand
                    Dim sql As String = String.Empty
                    If Not String.IsNullOrEmpty(_emplCode) Then
                        sql = <Script> 
                    SELECT MAX([INS_KEY]) as ODID FROM [dbo].[SSINSTAL] WHERE rtrim(substring([SUN_DATA],351,15))=@EmplCode AND [INS_TB] = 'POD' </Script>.Value
                        cm.CommandType = CommandType.Text
                        cm.CommandText = sql
                        cm.Parameters.AddWithValue("@EmplCode", _emplCode)
                    ElseIf Not String.IsNullOrEmpty(_mailId) Then
                        sql = <Script> 
                    SELECT MAX([INS_KEY]) as ODID FROM [dbo].[SSINSTAL] WHERE rtrim(substring([SUN_DATA],301,50))=@MailId AND [INS_TB] = 'POD' </Script>.Value
                        cm.CommandType = CommandType.Text
                        cm.CommandText = sql
                        cm.Parameters.AddWithValue("@MailId", _mailId)
                    ElseIf Not String.IsNullOrEmpty(_Ldap_Id) Then
                        sql = <Script> 
                    SELECT MAX([INS_KEY]) as ODID FROM [dbo].[SSINSTAL] WHERE rtrim(substring([SUN_DATA],366,50))=@Ldap_Id AND [INS_TB] = 'POD' </Script>.Value
                        cm.CommandType = CommandType.Text
                        cm.CommandText = sql
                        cm.Parameters.AddWithValue("@Ldap_Id", _Ldap_Id)

                    Else
                        sql = <Script> 
                    SELECT MAX([INS_KEY]) as ODID FROM [dbo].[SSINSTAL] WHERE rtrim(substring([SUN_DATA],482,25))=@WindowsLiveAccount AND [INS_TB] = 'POD' </Script>.Value
                        cm.CommandType = CommandType.Text
                        cm.CommandText = sql
                        cm.Parameters.AddWithValue("@WindowsLiveAccount", _windowsLiveAccount)
                    End If

                    Using dr As New SafeDataReader(cm.ExecuteReader)
                        If dr.Read Then
                            ' SafeDataReader returns an empty string for NULL, so no match yields
                            ' "" rather than an error. The whole trimmed INS_KEY is returned, not
                            ' just its first five characters.
                            mResult = dr.GetString("ODID").Trim
                        End If
                    End Using
                End Using
            End Using
        End Sub

    End Class

    ''' <summary>
    ''' Command object that reports whether any POD record's first five INS_KEY characters equal the
    ''' given user ID. Every non-database login path runs this check before it marks an identity
    ''' authenticated.
    ''' </summary>
    <Serializable()> _
    Private Class MappedUserCheck
        Inherits CommandBase
        Private mResult As Boolean
        Private _userId As String = String.Empty
        Public Shared Function Exists(ByVal userId As String) As Boolean
            Dim cmd As New MappedUserCheck
            cmd._userId = userId
            cmd = DataPortal.Execute(Of MappedUserCheck)(cmd)
            Return cmd.mResult
        End Function

        Private Sub New()
            'must be private
        End Sub

        Protected Overrides Sub DataPortal_Execute()
            Using cn As New SqlConnection(Database.PhoebusConnection)
                cn.Open()
                Using cm As SqlCommand = cn.CreateCommand
                    Dim sql As String = <Script> 
SELECT count([INS_KEY]) FROM [dbo].[SSINSTAL] WHERE substring([INS_KEY],1,5) = @user AND [INS_TB] = 'POD' </Script>.Value
                    cm.CommandText = sql
                    cm.CommandType = CommandType.Text
                    ' The ID is trimmed so that values with trailing padding still compare equal.
                    ' Exists returns True when at least one record matches.
                    cm.Parameters.AddWithValue("@user", _userId.Trim)
                    mResult = CType(cm.ExecuteScalar, Integer) > 0
                End Using
            End Using
        End Sub
    End Class

End Class

#End If
