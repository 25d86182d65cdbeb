Imports System.Data.SqlClient
Imports Csla
Imports Csla.Data
Imports velvatix.Helper

Namespace WF

    ''' <summary>
    ''' A work item of the workflow queue, in velvatix_WFI; its type is the security key of the
    ''' queue's actions.
    ''' </summary>
    <Serializable()> _
    Public Class WFI
        Inherits BusinessBase(Of WFI)

#Region " Business Methods "

        ''' <summary>
        ''' Every field is filled only by DataPortal_Fetch, and every property is read-only, so an
        ''' instance reflects a single database read.
        ''' </summary>
        Private _witId As Integer
        Private _witRef As String = String.Empty
        Private _witDesc As String = String.Empty
        Private _witUser As String = String.Empty
        Private _witDate As String = String.Empty
        Private _witStatus As String = String.Empty

        Public ReadOnly Property WitId() As Integer
            Get
                Return _witId
            End Get
        End Property

        Public ReadOnly Property WitRef() As String
            Get
                Return _witRef
            End Get
        End Property

        Public ReadOnly Property WitDesc() As String
            Get
                Return _witDesc
            End Get
        End Property

        Public ReadOnly Property WitUser() As String
            Get
                Return _witUser
            End Get
        End Property

        Public ReadOnly Property WitDate() As String
            Get
                Return _witDate
            End Get
        End Property

        Public ReadOnly Property WitStatus() As String
            Get
                Return _witStatus
            End Get
        End Property

        Protected Overrides Function GetIdValue() As Object
            ' The id is the integer WIT_ID, the same value that GetWFI looks up.
            Return _witId
        End Function

#End Region

#Region " Factory Methods "

        Public Shared Function GetWFI(ByVal witId As Integer) As WFI
            ' DataPortal.Fetch creates the object through the private constructor and then calls
            ' DataPortal_Fetch with this Criteria.
            Return DataPortal.Fetch(Of WFI)(New Criteria(witId))
        End Function

        Private Sub New()
            ' require use of factory methods
        End Sub

#End Region

#Region " Data Access "

        ''' <summary>
        ''' It must be serializable because the data portal may carry it across a process boundary.
        ''' </summary>
        <Serializable()> _
        Private Class Criteria
            Public WitId As Integer
            Public Sub New(ByVal witId As Integer)
                Me.WitId = witId
            End Sub
        End Class

        Private Overloads Sub DataPortal_Fetch(ByVal criteria As Criteria)
            ' The connection, command and reader each sit in a Using block, so all three are
            ' closed even when the item is missing.
            Using cn As New SqlConnection(Database.LanletecConnection)
                cn.Open()
                Using cm As SqlCommand = cn.CreateCommand
                    cm.CommandText = <script>SELECT * FROM [dbo].[velvatix_WFI] WHERE [WIT_ID] = @WIT_ID</script>.Value()
                    ' The id is passed as a parameter rather than joined into the SQL text.
                    cm.Parameters.AddWithValue("@WIT_ID", criteria.WitId)
                    Using dr As New SafeDataReader(cm.ExecuteReader)
                        ' Only the first returned row is read, and the field reads below need a
                        ' current row.
                        If Not dr.Read Then ExceptionThower.BusinessRuleStop("NOSUCHITEM", SatResourceProxy.ResStr("WFI"), criteria.WitId)
                        _witId = dr.GetInt32("WIT_ID")
                        _witRef = dr.GetString("WIT_REF").Trim
                        _witDesc = dr.GetString("WIT_DESC").Trim
                        _witUser = dr.GetString("WIT_USER").Trim
                        ' WIT_DATE is kept as trimmed text and not parsed, so its format is
                        ' whatever the column holds.
                        _witDate = dr.GetString("WIT_DATE").Trim
                        _witStatus = dr.GetString("WIT_STATUS").Trim
                    End Using
                End Using
            End Using
        End Sub

#End Region

    End Class

End Namespace
