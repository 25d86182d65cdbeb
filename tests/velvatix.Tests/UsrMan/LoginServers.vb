Imports System.Configuration
Imports System.Diagnostics
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading
Imports velvatix.UsrMan

''' <summary>
''' The servers of the other logins, on loopback ports of this machine: each starts with its test
''' class and stops after it. The ports of the mail and Windows Live servers are App.config's.
''' </summary>
Public Module LoginServers

    Private ReadOnly _mapped As New HashSet(Of String)

    ''' <summary>
    ''' Saves the user id as the super user does, with the mapping that fill sets, once per run.
    ''' </summary>
    Public Sub MapUser(ByVal id As String, ByVal fill As Action(Of OD))
        If Not _mapped.Add(id) Then Return
        Assert.True(LoginAs("VELVATIX", SuperUserPassword))
        Dim user As OD = OD.NewOD(id)
        user.Name = "Mapped " & id
        user.RoleId = "ADM"
        user.Password = "pw"
        fill(user)
        user.Save()
        velvatixPrincipal.Logout()
    End Sub

    Friend Function FreePort() As Integer
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        Dim port As Integer = CType(listener.LocalEndpoint, IPEndPoint).Port
        listener.Stop()
        Return port
    End Function

    Friend Function TempFolder() As String
        Dim folder As String = Path.Combine(Path.GetTempPath(), "velvatix-login-" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(folder)
        Return folder
    End Function

    ''' <summary>
    ''' Starts a stand-in beside the tests and waits for its "listening" line; later lines go to lines.
    ''' </summary>
    Friend Function StartStandIn(ByVal exe As String, ByVal args As String, Optional ByVal lines As List(Of String) = Nothing) As Process
        Dim folder As String = Path.GetDirectoryName(GetType(TestDatabase).Assembly.Location)
        Dim start As New ProcessStartInfo("mono", String.Format("""{0}"" {1}", Path.Combine(folder, exe), args))
        start.UseShellExecute = False
        start.RedirectStandardOutput = True
        Dim server As Process = Process.Start(start)
        Dim line As String = server.StandardOutput.ReadLine
        If line Is Nothing OrElse Not line.StartsWith("listening") Then Throw New InvalidOperationException(exe & " did not start: " & line)
        If lines IsNot Nothing Then
            Dim reader As New Thread(Sub()
                                         Dim received As String = server.StandardOutput.ReadLine
                                         While received IsNot Nothing
                                             SyncLock lines
                                                 lines.Add(received)
                                             End SyncLock
                                             received = server.StandardOutput.ReadLine
                                         End While
                                     End Sub)
            reader.IsBackground = True
            reader.Start()
        End If
        Return server
    End Function

    ''' <summary>
    ''' Waits, allocating nothing, until the directory servers here have dropped the connections of
    ''' the last login: they close a connection idle for a second (slapd within two). mono's LDAP
    ''' client crashes the process now and then when the GC finalizes a connection that is still open
    ''' or being closed by the server.
    ''' </summary>
    Friend Sub Settle()
        Thread.Sleep(2500)
    End Sub

    Friend Sub StopServer(ByVal server As Process, Optional ByVal folder As String = Nothing)
        If Not server.HasExited Then server.Kill()
        server.WaitForExit()
        If folder IsNot Nothing Then Directory.Delete(folder, True)
    End Sub

End Module

''' <summary>
''' Debian's slapd with a small directory: lda1, lda2 and lda3 (password secretN); lda2's entry names
''' its user in the attribute PhoebusID, from a schema of its own in the config.
''' </summary>
Public Class OpenLdapServer
    Implements IDisposable

    Public Const People As String = "ou=people,dc=velvatix,dc=test"
    Private ReadOnly _folder As String = TempFolder()
    Private ReadOnly _port As Integer = FreePort()
    Private ReadOnly _slapd As Process

    Public Sub New()
        Dim conf As String = Path.Combine(_folder, "slapd.conf")
        Dim ldif As String = Path.Combine(_folder, "directory.ldif")
        Directory.CreateDirectory(Path.Combine(_folder, "data"))
        File.WriteAllText(conf, String.Format(
"include /etc/ldap/schema/core.schema
include /etc/ldap/schema/cosine.schema
include /etc/ldap/schema/inetorgperson.schema
attributetype ( 1.3.6.1.4.1.4203.666.11.1 NAME 'PhoebusID' EQUALITY caseIgnoreMatch SYNTAX 1.3.6.1.4.1.1466.115.121.1.15 )
objectclass ( 1.3.6.1.4.1.4203.666.11.2 NAME 'velvatixUser' AUXILIARY MAY PhoebusID )
pidfile {0}/slapd.pid
idletimeout 1
modulepath /usr/lib/ldap
moduleload back_mdb
database mdb
suffix ""dc=velvatix,dc=test""
directory {0}/data
access to attrs=userPassword by anonymous auth by * none
access to * by * read
", _folder))
        File.WriteAllText(ldif, String.Format(
"dn: dc=velvatix,dc=test
objectClass: dcObject
objectClass: organization
o: velvatix
dc: velvatix

dn: {0}
objectClass: organizationalUnit
ou: people

dn: cn=lda1,{0}
objectClass: inetOrgPerson
cn: lda1
sn: One
userPassword: secret1

dn: cn=lda2,{0}
objectClass: inetOrgPerson
objectClass: velvatixUser
cn: lda2
sn: Two
userPassword: secret2
PhoebusID: LO2

dn: cn=lda3,{0}
objectClass: inetOrgPerson
cn: lda3
sn: Three
userPassword: secret3
", People))
        Dim add As Process = Process.Start(New ProcessStartInfo("/usr/sbin/slapadd", String.Format("-f ""{0}"" -l ""{1}""", conf, ldif)) With {.UseShellExecute = False})
        add.WaitForExit()
        If add.ExitCode <> 0 Then Throw New InvalidOperationException("slapadd failed")
        _slapd = Process.Start(New ProcessStartInfo("/usr/sbin/slapd", String.Format("-f ""{0}"" -h ldap://127.0.0.1:{1}/ -d 0", conf, _port)) With {.UseShellExecute = False})
        For attempt As Integer = 1 To 100
            Try
                Using probe As New TcpClient("127.0.0.1", _port)
                End Using
                Return
            Catch ex As SocketException
                Thread.Sleep(100)
            End Try
        Next
        Throw New InvalidOperationException("slapd did not start")
    End Sub

    ''' <summary>
    ''' The LDAP path of an entry of the directory.
    ''' </summary>
    Public Function Url(ByVal dn As String) As String
        Return String.Format("LDAP://127.0.0.1:{0}/{1}", _port, dn)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        StopServer(_slapd, _folder)
    End Sub

End Class

''' <summary>
''' The Active Directory stand-in (stubs/LdapServer) for the domain VELV: ada1 and ada2, password
''' adsecretN.
''' </summary>
Public Class ActiveDirectoryServer
    Implements IDisposable

    Public Const Domain As String = "VELV"
    Public Const Base As String = "DC=velv,DC=test"
    Private ReadOnly _folder As String = TempFolder()
    Private ReadOnly _port As Integer = FreePort()
    Private ReadOnly _server As Process

    Public Sub New()
        Dim ldif As String = Path.Combine(_folder, "directory.ldif")
        File.WriteAllText(ldif, String.Format(
"dn: {0}
objectClass: domain
dc: velv

dn: CN=Users,{0}
objectClass: container
cn: Users

dn: CN=AD One,CN=Users,{0}
objectClass: user
cn: AD One
sAMAccountName: ada1
userPassword: adsecret1

dn: CN=AD Two,CN=Users,{0}
objectClass: user
cn: AD Two
sAMAccountName: ada2
userPassword: adsecret2
", Base))
        _server = StartStandIn("LdapStandIn.exe", String.Format("{0} {1} ""{2}""", _port, Domain, ldif))
    End Sub

    Public ReadOnly Property Url() As String
        Get
            Return String.Format("LDAP://127.0.0.1:{0}/{1}", _port, Base)
        End Get
    End Property

    Public Sub Dispose() Implements IDisposable.Dispose
        StopServer(_server, _folder)
    End Sub

End Class

''' <summary>
''' The SMTP stand-in (stubs/SmtpServer) on the Gmail port of App.config, taking mail from
''' gm1@gmail.example (gmsecret) and ml1@mail.example (mlsecret); it records each mail's envelope.
''' </summary>
Public Class MailServer
    Implements IDisposable

    Public ReadOnly Port As Integer = CInt(ConfigurationManager.AppSettings("GMailSmtpPort"))
    Private ReadOnly _mails As New List(Of String)
    Private ReadOnly _server As Process

    Public Sub New()
        _server = StartStandIn("SmtpStandIn.exe", Port & " gm1@gmail.example:gmsecret ml1@mail.example:mlsecret", _mails)
    End Sub

    ''' <summary>
    ''' True once the server has taken a mail from sender to recipient.
    ''' </summary>
    Public Function Received(ByVal sender As String, ByVal recipient As String) As Boolean
        Dim envelope As String = String.Format("mail from {0} to {1}", sender, recipient)
        For attempt As Integer = 1 To 50
            SyncLock _mails
                If _mails.Contains(envelope) Then Return True
            End SyncLock
            Thread.Sleep(100)
        Next
        Return False
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        StopServer(_server)
    End Sub

End Class

''' <summary>
''' The Windows Live stand-in (stubs/WindowsLive) on the port of App.config's WindowsLiveServer:
''' token tok-wl1 stands for wl1@live.example and tok-wl9 for wl9@live.example.
''' </summary>
Public Class WindowsLiveServer
    Implements IDisposable

    Private ReadOnly _server As Process

    Public Sub New()
        Dim port As Integer = New Uri(ConfigurationManager.AppSettings("WindowsLiveServer")).Port
        _server = StartStandIn("WindowsLiveStandIn.exe", port & " tok-wl1=wl1@live.example tok-wl9=wl9@live.example")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        StopServer(_server)
    End Sub

End Class
