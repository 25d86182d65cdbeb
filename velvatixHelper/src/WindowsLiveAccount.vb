Imports System.Configuration
Imports System.Net
Imports System.Text.RegularExpressions

''' <summary>
''' The Windows Live (Microsoft) account that an access token stands for, read from the
''' account service's profile of the token's owner.
''' </summary>
Public Class WindowsLiveAccount

    Private Const ProfilePath As String = "/v5.0/me?access_token={0}"

    Public name As String
    Private _account As String

    Public Shared Function GetWindowsLiveAccount(ByVal access_token As String) As WindowsLiveAccount
        Dim profile As String
        Using client As New WebClient
            client.Encoding = Text.Encoding.UTF8
            profile = client.DownloadString(ProfileServer() & String.Format(ProfilePath, Uri.EscapeDataString(access_token)))
        End Using
        Dim result As New WindowsLiveAccount
        result.name = JsonValue(profile, "name")
        result._account = If(JsonValue(profile, "account"), JsonValue(profile, "preferred"))
        Return result
    End Function

    ''' <summary>
    ''' The account's e-mail address.
    ''' </summary>
    Public Function GetAccount() As String
        Return If(_account, String.Empty)
    End Function

    ''' <summary>
    ''' The account service's address and port, from the setting WindowsLiveServer.
    ''' </summary>
    Private Shared Function ProfileServer() As String
        Return If(ConfigurationManager.AppSettings("WindowsLiveServer"), "https://apis.live.net").TrimEnd("/"c)
    End Function

    Private Shared Function JsonValue(ByVal json As String, ByVal key As String) As String
        Dim m As Match = Regex.Match(json, """" & key & """\s*:\s*""((?:[^""\\]|\\.)*)""")
        Return If(m.Success, Regex.Unescape(m.Groups(1).Value), Nothing)
    End Function

End Class
