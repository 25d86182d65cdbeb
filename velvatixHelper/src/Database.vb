Imports System.Configuration
Imports System.Data.SqlClient

''' <summary>
''' The connection strings of the program's config file: Phoebus (the ledger) and Lanletec.
''' </summary>
Public Class Database

    Public Shared ReadOnly Property PhoebusConnection() As String
        Get
            Return ConnectionString("Phoebus")
        End Get
    End Property

    Public Shared ReadOnly Property LanletecConnection() As String
        Get
            Return ConnectionString("Lanletec")
        End Get
    End Property

    ''' <summary>
    ''' The database that the Phoebus connection opens.
    ''' </summary>
    Public Shared ReadOnly Property DefaultDB() As String
        Get
            Return New SqlConnectionStringBuilder(PhoebusConnection).InitialCatalog
        End Get
    End Property

    Private Shared Function ConnectionString(ByVal name As String) As String
        Dim setting As ConnectionStringSettings = ConfigurationManager.ConnectionStrings(name)
        If setting Is Nothing Then Throw New ConfigurationErrorsException(String.Format("The config file has no connection string {0}", name))
        Return setting.ConnectionString
    End Function

End Class
