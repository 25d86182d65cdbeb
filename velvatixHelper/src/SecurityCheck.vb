Imports System.Data.SqlClient

''' <summary>
''' Checks the password of the user who is logged in, as the login does.
''' </summary>
Public Class SecurityCheck

    Public Shared Function PassValid(ByVal password As String) As Boolean
        Dim userId As String = Context.velvatixContext.CurrentUserCode
        Using cn As New SqlConnection(Database.PhoebusConnection)
            cn.Open()
            Using cm As SqlCommand = cn.CreateCommand
                cm.CommandText = <script>
                    SELECT count(INS_KEY) FROM dbo.SSINSTAL WHERE substring(INS_KEY,1,5)=@user AND substring(SUN_DATA,432,50)=@pw AND INS_TB='POD'
                                 </script>.Value
                cm.Parameters.AddWithValue("@user", userId)
                ' The stored value is the hash of the user code followed by the password. Hash
                ' returns 28 characters, so 22 spaces pad it to the 50 compared in SQL.
                cm.Parameters.AddWithValue("@pw", StrUtilities.FitRight(velvatixHash.Hash(userId & password), 50, " "c))
                ' DNz turns the count into an Integer, treating a NULL result as 0. At least one
                ' matching row means the password is accepted.
                Return StrUtilities.DNz(cm.ExecuteScalar, 0) > 0
            End Using
        End Using
    End Function

End Class
