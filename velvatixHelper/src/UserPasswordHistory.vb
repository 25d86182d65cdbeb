Imports System.Data.SqlClient

''' <summary>
''' The hashes of the passwords a user has had, in velvatix_PASSHISTORY.
''' </summary>
Public Class UserPasswordHistory

    ''' <summary>
    ''' The user whose hashes were loaded. IsPasswordHasBeenUsed prefixes each candidate password
    ''' with it, as RegisterPassword does.
    ''' </summary>
    Private ReadOnly _userId As String
    ''' <summary>
    ''' A snapshot taken at load time. Passwords registered later are missing until the history is
    ''' fetched again.
    ''' </summary>
    Private ReadOnly _hashes As New List(Of String)

    Private Sub New(ByVal userId As String)
        _userId = userId
    End Sub

    ''' <summary>
    ''' Reads every row of the user. With no rows the history is empty and every password counts as
    ''' unused.
    ''' </summary>
    Public Shared Function GetPasswordHistory(ByVal userId As String) As UserPasswordHistory
        Dim history As New UserPasswordHistory(userId)
        Using cn As New SqlConnection(Database.LanletecConnection)
            cn.Open()
            Using cm As SqlCommand = cn.CreateCommand
                cm.CommandText = "SELECT PASS_HASH FROM velvatix_PASSHISTORY WHERE USER_ID=@USER_ID"
                cm.Parameters.AddWithValue("@USER_ID", userId)
                Using dr As SqlDataReader = cm.ExecuteReader
                    While dr.Read
                        history._hashes.Add(dr.GetString(0))
                    End While
                End Using
            End Using
        End Using
        Return history
    End Function

    Public Function IsPasswordHasBeenUsed(ByVal password As String) As Boolean
        ' Hashes userId followed by the password, as RegisterPassword stores it; user "AB" with
        ' password "x" hashes "ABx". The user id must therefore be spelled exactly as it was at
        ' registration.
        Return _hashes.Contains(velvatixHash.Hash(_userId & password))
    End Function

    ''' <summary>
    ''' Inserts a new row on every call without checking for duplicates. Histories already loaded do
    ''' not see it.
    ''' </summary>
    Public Shared Sub RegisterPassword(ByVal userId As String, ByVal password As String)
        Using cn As New SqlConnection(Database.LanletecConnection)
            cn.Open()
            Using cm As SqlCommand = cn.CreateCommand
                cm.CommandText = "INSERT INTO velvatix_PASSHISTORY (USER_ID, PASS_HASH, UPDATED) VALUES (@USER_ID, @PASS_HASH, @UPDATED)"
                cm.Parameters.AddWithValue("@USER_ID", userId)
                cm.Parameters.AddWithValue("@PASS_HASH", velvatixHash.Hash(userId & password))
                ' UPDATED gets today's date as yyyyMMdd text.
                cm.Parameters.AddWithValue("@UPDATED", Today.ToSunDate)
                cm.ExecuteNonQuery()
            End Using
        End Using
    End Sub

End Class
