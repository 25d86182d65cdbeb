' Holds every SSINSTAL row tagged 'POD' as read-only ODInfo items in a shared field, and answers
' code, description and validation lookups from that in-memory copy. GetODInfoList reads the
' database only while the shared field is empty. The data therefore stays as first loaded until
' InvalidateCache clears it. TransferOut walks the same list and writes the full OD records of a
' code range to an XML file.
Imports velvatix.Helper
Imports Csla
Imports Csla.Data
Imports velvatix.Helper.Action
Imports System.Data.SqlClient
Imports Csla.Validation

<Serializable()> _
Public Class ODInfoList
    Inherits ReadOnlyListBase(Of ODInfoList, ODInfo)

#Region "Business Methods"
    ''' <summary>
    ''' Codes are compared as strings and both ends of the range are included. For example, From "A"
    ''' To "C" takes "B5" and "C" but not "C1", which sorts after "C". Each code in range costs one
    ''' OD.GetOD fetch. The return value is the number of rows written, which is 0 when nothing
    ''' matches.
    ''' </summary>
    Public Shared Function TransferOut(ByVal Code_From As String, ByVal Code_To As String, ByVal FileName As String) As Integer
        Dim dsTransferOut As DataTable = New DataTable(GetType(OD).ToString())
        Dim Adapter As New ObjectAdapter()
        For Each odInf As ODInfo In GetODInfoList()
            If odInf.Code >= Code_From And odInf.Code <= Code_To Then
                Adapter.Fill(dsTransferOut, OD.GetOD(odInf.Code))
            End If
        Next
        ' Drops the object-state columns, which come with the first filled row, so the file
        ' carries only the record's own fields.
        If dsTransferOut.Columns.Contains("IsNew") Then
            dsTransferOut.Columns.Remove("IsNew")
            dsTransferOut.Columns.Remove("IsValid")
            dsTransferOut.Columns.Remove("IsSavable")
            dsTransferOut.Columns.Remove("IsDeleted")
            dsTransferOut.Columns.Remove("IsDirty")
            dsTransferOut.Columns.Remove("BrokenRulesCollection")
        End If
        dsTransferOut.WriteXml(FileName)
        Return dsTransferOut.Rows.Count
    End Function

    Public Shared Function GetName(ByVal pUserID As String) As String
        Dim retInfo As ODInfo = Nothing
        If ContainsCode(pUserID, retInfo) Then
            Return retInfo.Description
        Else
            Return String.Empty
        End If
    End Function

    Public Shared Function GetDescription(ByVal pUserID As String) As String
        Return GetName(pUserID)
    End Function

    Public Shared Function GetODInfo(ByVal Code As String) As ODInfo
        ' Starting from an empty ODInfo means an unknown code still yields an object rather than
        ' Nothing.
        Dim ret As ODInfo = ODInfo.EmptyODInfo()
        ContainsCode(Code, ret)
        Return ret
    End Function

#End Region

#Region " Constructors "
    Private Sub New()
        ' require use of factory methods
    End Sub
#End Region

#Region " Factory Methods "

    Public Shared Function GetODInfoList() As ODInfoList

        ' Fills the shared field on first use only, so every later caller gets this same instance.
        If _list Is Nothing Then
            _list = DataPortal.Fetch(Of ODInfoList)(New FilterCriteria())
        End If
        Return _list

    End Function

    Public Shared Sub InvalidateCache()

        _list = Nothing

    End Sub

    Public Shared Function ContainsCode(ByVal Code As String, Optional ByRef RetInfo As ODInfo = Nothing) As Boolean

        ' Matches each item's ToString text against the trimmed code and returns at the first hit.
        ' RetInfo is left as passed when nothing matches. Code must not be Nothing, because Trim
        ' is called on it.
        For Each odInf As ODInfo In GetODInfoList()
            If odInf.ToString() = Code.Trim() Then
                RetInfo = odInf
                Return True
            End If
        Next
        Return False

    End Function

    Public Shared Function ContainsCode(ByVal Target As Object, ByVal e As RuleArgs) As Boolean
        ' In this rule-handler form, the method reads the rule's property from the target by late
        ' binding. On a miss it fills e.Description, so the rule reports as broken.
        Dim Code As String = CallByName(Target, e.PropertyName, CallType.Get)


        If ContainsCode(Code) Then
            Return True
        Else
            e.Description = String.Format(ResStr("NOSUCHITEM"), ResStr("OD"), Code)
            Return False
        End If

    End Function

#End Region

#Region " Data Access & Object Fetch "
    'BindingList/IBindingList

    Private Overloads Sub DataPortal_Fetch(ByVal criteria As FilterCriteria)

        ' Both flags are lifted so that Add works during loading without raising a change event
        ' per row. They are restored once loading ends.
        RaiseListChangedEvents = False
        IsReadOnly = False
        Using cn As New SqlConnection(Database.LanletecConnection)
            cn.Open()
            ExecuteFetch(cn, criteria)
        End Using
        IsReadOnly = True
        RaiseListChangedEvents = True

    End Sub

    Private Overloads Sub ExecuteFetch(ByVal cn As SqlConnection, ByVal criteria As FilterCriteria)

        Using cm As SqlCommand = cn.CreateCommand
            cm.CommandType = CommandType.Text
            cm.CommandText = <script> SELECT * FROM [dbo].[SSINSTAL] WHERE [INS_TB] = 'POD'</script>.Value()
            Using dr As New SafeDataReader(cm.ExecuteReader)
                Do While dr.Read()
                    Me.Add(ODInfo.GetODInfo(dr))
                Loop
            End Using
        End Using

    End Sub
    <Serializable()> _
    Private Class FilterCriteria
    End Class

#End Region

    Private Shared _list As ODInfoList

End Class
