Imports System.Diagnostics
Imports System.IO

''' <summary>
''' Starts the SQL Server stand-in once per test run on a fresh database built from db/velvatix.sql,
''' on the port of App.config's connection strings, and stops it when the run ends.
''' </summary>
Public Class TestDatabase

    Private Shared _server As Process

    Public Sub New()
        SyncLock GetType(TestDatabase)
            If _server IsNot Nothing Then Return
            Dim folder As String = Path.GetDirectoryName(GetType(TestDatabase).Assembly.Location)
            Dim dbFile As String = Path.Combine(Path.GetTempPath(), "velvatix-tests-" & Guid.NewGuid.ToString("N") & ".db")
            Dim port As Integer = New SqlClient.SqlConnectionStringBuilder(velvatix.Helper.Database.PhoebusConnection).DataSource.Split(","c)(1)
            Dim start As New ProcessStartInfo("mono", String.Format("""{0}"" {1} ""{2}""", Path.Combine(folder, "SqlServerStandIn.exe"), port, dbFile))
            start.UseShellExecute = False
            start.RedirectStandardOutput = True
            _server = Process.Start(start)
            Dim line As String = _server.StandardOutput.ReadLine
            If line Is Nothing OrElse Not line.StartsWith("listening") Then Throw New InvalidOperationException("The SQL Server stand-in did not start: " & line)
            AddHandler AppDomain.CurrentDomain.DomainUnload, Sub() Stop_(dbFile)
            AddHandler AppDomain.CurrentDomain.ProcessExit, Sub() Stop_(dbFile)
        End SyncLock
    End Sub

    Private Shared Sub Stop_(ByVal dbFile As String)
        Try
            If Not _server.HasExited Then _server.Kill()
            File.Delete(dbFile)
        Catch ex As Exception
        End Try
    End Sub

End Class

<CollectionDefinition("Database")>
Public Class DatabaseCollection
    Implements ICollectionFixture(Of TestDatabase)
End Class

''' <summary>
''' Logs in afresh: the attempt counter and the cached rights of the last user are dropped.
''' </summary>
Public Module Session

    Public Const SuperUserPassword As String = "SUPERUSER_PASSWORD_PLACEHOLDER"

    Public Function LoginAs(ByVal user As String, ByVal password As String) As Boolean
        velvatix.UsrMan.velvatixPrincipal.Logout()
        velvatix.UsrMan.Permission.InvalidateCache()
        velvatix.UsrMan.DAG.InvalidateCache()
        Return velvatix.UsrMan.velvatixPrincipal.Login(user, password)
    End Function

    ''' <summary>
    ''' As the super user: a new group whose role rights are N by default, blank but for the flags
    ''' given as "ACTION=Y" or "ACTION=N", and its user "group1" with the password pw, logged in.
    ''' </summary>
    Public Function LoginInNewGroup(ByVal group As String, ByVal ParamArray flags() As String) As Boolean
        Assert.True(LoginAs("VELVATIX", SuperUserPassword))
        Dim role As velvatix.UsrMan.OG = velvatix.UsrMan.OG.NewOG(group)
        role.RoleName = group
        role.Save()
        Dim record As Char() = ("N" & New String(" "c, 80)).ToCharArray
        For Each flag As String In flags
            record(velvatix.UsrMan.OPDictionary.Position(flag.Split("="c)(0)) + 1) = flag.Last
        Next
        Dim rights As velvatix.UsrMan.OP = velvatix.UsrMan.OP.NewOP(group, "***")
        rights.OPDATA = New String(record)
        rights.DefaultPermission = "N"
        rights.Save()
        Dim user As velvatix.UsrMan.OD = velvatix.UsrMan.OD.NewOD(group & "1")
        user.Name = group
        user.RoleId = group
        user.Password = "pw"
        user.Save()
        Return LoginAs(group & "1", "pw")
    End Function

End Module
