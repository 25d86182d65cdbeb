' Reads every SSINSTAL row tagged 'POG' into a read-only list of OGInfo items, and answers code,
' description and validation lookups by scanning that list. GetOGInfoList returns the shared _list
' when one is set and otherwise fetches a fresh list through the DataPortal. Every lookup goes
' through that method. TransferOut uses the same list to pick a code range and writes the full OG
' records to XML.
Imports System.ComponentModel
Imports Csla
Imports velvatix.Helper.Constants
Imports Csla.Validation
Imports Csla.Data
Imports System.Data.SqlClient
Imports velvatix.Helper

<Serializable()> _
Public Class OGInfoList
    Inherits ReadOnlyListBase(Of OGInfoList, OGInfo)

#Region " Business Methods "
    ''' <summary>
    ''' Range bounds are inclusive string comparisons, so From "A" To "C" takes "B5" and "C" but not
    ''' "C1". Each code in range is read again with OG.GetBO. The return value is the number of rows
    ''' written.
    ''' </summary>
    Public Shared Function TransferOut(ByVal Code_From As String, ByVal Code_To As String, ByVal FileName As String) As Integer
        Dim dsTransferOut As DataTable = New DataTable(GetType(OG).ToString())
        Dim Adapter As New ObjectAdapter()
        For Each ogInf As OGInfo In GetOGInfoList()
            If ogInf.Code >= Code_From And ogInf.Code <= Code_To Then
                Adapter.Fill(dsTransferOut, OG.GetBO(ogInf.Code))
            End If
        Next
        ' The state columns exist only after at least one object has been filled. With no code in
        ' range, the table has no columns and no rows are written.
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

#End Region

#Region " Constructors "

    Private Sub New()
        ' require use of factory methods
    End Sub

#End Region

#Region " Factory Methods "

    Public Shared Function GetOGInfoList() As OGInfoList

        ' Returns the shared list when it is set. A freshly fetched list is returned directly and
        ' is not stored in _list.
        If _list IsNot Nothing Then Return _list

        Return DataPortal.Fetch(Of OGInfoList)(New FilterCriteria())

    End Function

    Public Shared Sub InvalidateCache()

        _list = Nothing

    End Sub

    Public Shared Function GetOGInfo(ByVal Code As String) As OGInfo

        ' Seeded with an empty info that carries the requested code. An unknown code "X" therefore
        ' yields Code "X" with an empty description instead of Nothing.
        Dim retInfo As OGInfo = OGInfo.EmptyOGInfo(Code)
        ContainsCode(Code, retInfo)
        Return retInfo

    End Function

    Public Shared Function GetDescription(ByVal OGCode As String) As String

        Dim retInfo As OGInfo = Nothing
        ContainsCode(OGCode, retInfo)
        ' retInfo stays Nothing when ContainsCode finds no match.
        If retInfo Is Nothing Then Return String.Empty
        Return retInfo.Description

    End Function

    Public Shared Function ContainsCode(ByVal Code As String, Optional ByRef RetInfo As OGInfo = Nothing) As Boolean

        For Each cacheInfo As OGInfo In GetOGInfoList()
            ' Both sides are trimmed, so " ADM " matches a stored "ADM". The first match wins, and
            ' Code must not be Nothing.
            If cacheInfo.Code.Trim() = Code.Trim() Then
                RetInfo = cacheInfo
                Return True
            End If
        Next
        Return False

    End Function
    Public Shared Function ContainsCode(ByVal Target As Object, ByVal e As RuleArgs) As Boolean

        Dim Code As String = CallByName(Target, e.PropertyName, CallType.Get)


        If ContainsCode(Code) Then
            Return True
        Else
            ' On a miss, e.Description gets the not-found message with the code, which marks the
            ' rule as broken.
            e.Description = String.Format(ResStr("NOSUCHITEM"), ResStr("OG"), Code)
            Return False
        End If

    End Function

#End Region

#Region " Data Access "

    'BindingList/IBindingList

    Private Overloads Sub DataPortal_Fetch(ByVal criteria As FilterCriteria)

        ' Read-only state and change events are switched off so that Add can load the rows. Both
        ' are restored afterwards.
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
            cm.CommandText = <Script>SELECT * FROM [dbo].[SSINSTAL] WHERE [INS_TB] = 'POG'</Script>.Value()
            Using dr As New SafeDataReader(cm.ExecuteReader)
                Do While dr.Read()
                    Me.Add(OGInfo.GetOGInfo(dr))
                Loop
            End Using
        End Using

    End Sub

    <Serializable()> _
    Private Class FilterCriteria
    End Class
#End Region


    Private Shared _list As OGInfoList
End Class
