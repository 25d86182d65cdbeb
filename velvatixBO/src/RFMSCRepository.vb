Imports System.Data.SqlClient
Imports velvatix.Helper
Imports velvatix.Helper.Context

''' <summary>
''' A store of texts by key in velvatix_RFMSC, under a ledger and the table code of the repository;
''' a text may be kept compressed.
''' </summary>
Public Class RFMSCRepository

    ''' <summary>
    ''' Marker written to LOOKUP for compressed rows; GetFromRepository compares against it to
    ''' decide whether to decompress.
    ''' </summary>
    Private Const COMPRESSED As String = "Z"
    Private ReadOnly _ledger As String

    ''' <summary>
    ''' The repository of a ledger, the current one when none is given.
    ''' </summary>
    Public Sub New(Optional ByVal ledger As String = Nothing)
        ' Only Nothing falls back to the current ledger, and an empty string is kept as given. The
        ' ledger is fixed here, so a later context change does not move this instance.
        _ledger = If(ledger, velvatixContext.CurrentLDG)
    End Sub

    ''' <summary>
    ''' The VELVATIX_TB code of the repository's rows.
    ''' </summary>
    Protected Overridable ReadOnly Property TableCode() As String
        Get
            ' Every command, reads and writes alike, passes this code, so a subclass that
            ' overrides it keeps its rows apart under its own code.
            Return "REP"
        End Get
    End Property

    ''' <summary>
    ''' The compress flag sets both the LOOKUP marker and the form of PSM_DATA, so a saved row's
    ''' marker always matches its content. UPDATED is set to today.
    ''' </summary>
    Public Sub SaveToRepository(ByVal key As String, ByVal content As String, ByVal compress As Boolean)
        Using cn As New SqlConnection(Database.LanletecConnection)
            cn.Open()
            Using cm As SqlCommand = cn.CreateCommand
                cm.CommandType = CommandType.StoredProcedure
                cm.CommandText = "velvatix_RFMSC_InsertUpdate"
                cm.Parameters.AddWithValue("@VELVATIX_DB", _ledger)
                cm.Parameters.AddWithValue("@VELVATIX_TB", TableCode)
                cm.Parameters.AddWithValue("@KEY_FIELDS", key)
                cm.Parameters.AddWithValue("@LOOKUP", If(compress, COMPRESSED, String.Empty))
                cm.Parameters.AddWithValue("@UPDATED", Today.ToSunDate)
                cm.Parameters.AddWithValue("@PSM_DATA", If(compress, Compressor.Compress(content), content))
                cm.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    Public Function DataExists(ByVal key As String) As Boolean
        Using cn As New SqlConnection(Database.LanletecConnection)
            cn.Open()
            ' NewCommand appends the ledger, table code and key conditions.
            Using cm As SqlCommand = NewCommand(cn, "SELECT count(*) FROM velvatix_RFMSC", key)
                Return StrUtilities.DNz(cm.ExecuteScalar, 0) > 0
            End Using
        End Using
    End Function

    ''' <summary>
    ''' The text stored under the key, or Nothing when there is none.
    ''' </summary>
    Public Function GetFromRepository(ByVal key As String) As String
        Using cn As New SqlConnection(Database.LanletecConnection)
            cn.Open()
            Using cm As SqlCommand = NewCommand(cn, "SELECT LOOKUP, PSM_DATA FROM velvatix_RFMSC", key)
                Using dr As New Csla.Data.SafeDataReader(cm.ExecuteReader)
                    ' A missing row gives Nothing, while an uncompressed row holding empty text
                    ' gives an empty string, so callers can tell the two apart.
                    If Not dr.Read Then Return Nothing
                    Dim content As String = dr.GetString("PSM_DATA")
                    ' Only the exact marker triggers decompression; any other LOOKUP value returns
                    ' the text as stored.
                    Return If(dr.GetString("LOOKUP") = COMPRESSED, Compressor.Decompress(content), content)
                End Using
            End Using
        End Using
    End Function

    Public Sub DeleteFromRepository(ByVal key As String)
        Using cn As New SqlConnection(Database.LanletecConnection)
            cn.Open()
            Using cm As SqlCommand = NewCommand(cn, "DELETE FROM velvatix_RFMSC", key)
                cm.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' The caller owns the returned command and disposes it with Using. All three values go in as
    ''' parameters, not spliced into the text, and a Nothing key is sent as an empty string.
    ''' </summary>
    Private Function NewCommand(ByVal cn As SqlConnection, ByVal statement As String, ByVal key As String) As SqlCommand
        Dim cm As SqlCommand = cn.CreateCommand
        cm.CommandText = statement & " WHERE VELVATIX_DB = @VELVATIX_DB AND VELVATIX_TB = @VELVATIX_TB AND KEY_FIELDS = @KEY_FIELDS"
        cm.Parameters.AddWithValue("@VELVATIX_DB", _ledger)
        cm.Parameters.AddWithValue("@VELVATIX_TB", TableCode)
        cm.Parameters.AddWithValue("@KEY_FIELDS", If(key, String.Empty))
        Return cm
    End Function

End Class
