' Loads a read-only list of OPInfo rows from the SSINSTAL table, limited to rows whose INS_TB is
' 'POP', and uses it for code lookups and XML export. GetOPInfoList fetches the list through the
' CSLA data portal only while the shared _list is empty, and keeps that instance for the whole
' process until InvalidateCache clears it. ContainsCode and TransferOut both read through
' GetOPInfoList, so they keep seeing the cached rows until the cache is cleared.
Imports Csla
Imports Csla.Data
Imports System.Data.SqlClient
Imports velvatix.Helper.Utilities
Imports SysDB = velvatix.Helper.Database
Imports System.Xml.Linq

Imports Csla.Serialization
Imports velvatix.Helper

Imports Csla.Rules
Imports velvatix.Helper.spcExtensions
Imports System.Text.RegularExpressions

<Serializable()> _
Public Class OPInfoList
    Inherits ReadOnlyListBase(Of OPInfoList, OPInfo)

    Private Shared _list As OPInfoList
    Public Shared Function TransferOut(ByVal Code_From As String, ByVal Code_To As String, ByVal FileName As String) As Integer

        Dim tb As New DataTable(GetType(OP).ToString)
        Dim adp As New ObjectAdapter
        For Each info As OPInfo In GetOPInfoList()
            ' RoleId is compared as a string and both bounds are inclusive, so the range "A" to
            ' "C" keeps "B2" but drops "C1", because "C1" sorts after "C". Each entry that is kept
            ' is reloaded as a full OP object before it is added to the table.
            If info.RoleId >= Code_From And info.RoleId <= Code_To Then
                adp.Fill(tb, OP.GetBO(info.ToString))
            End If
        Next
        ' These removals drop the CSLA state properties the adapter turned into columns. They run
        ' in order inside one Try, so an exception on one column silently ends the sequence and
        ' the file is still written.
        Try
            tb.Columns.Remove("IsNew")
            tb.Columns.Remove("IsValid")
            tb.Columns.Remove("IsSavable")
            tb.Columns.Remove("IsDeleted")
            tb.Columns.Remove("IsDirty")
            tb.Columns.Remove("BrokenRulesCollection")
        Catch ex As Exception
        End Try

        tb.WriteXml(FileName)
        ' Returns zero when no RoleId falls in the range, and the file is still written in that
        ' case.
        Return tb.Rows.Count

    End Function

    Private Sub New()
    End Sub

#Region " Data Access "

    Public Shared Function GetOPInfoList() As OPInfoList
        If _list Is Nothing Then
            _list = DataPortal.Fetch(Of OPInfoList)(New FilterCriteria())
        End If
        Return _list
    End Function

    Public Shared Sub InvalidateCache()
        _list = Nothing
    End Sub

    ''' <summary>
    ''' The pattern matches the text before the first colon, or the text after a colon. For
    ''' "R1:DB1", the first match is "R1" and NextMatch gives "DB1". For "R1" alone there is no
    ''' second match, so Dtb is an empty string.
    ''' </summary>
    Public Shared Function ContainsCode(ByVal ID As String, Optional ByRef RetInfo As OPInfo = Nothing) As Boolean
        Dim RoleId As String = Regex.Match(ID, "(?<=[\:])[^\:]*|^[^\:]*").ToString
        Dim Dtb As String = Regex.Match(ID, "(?<=[\:])[^\:]*|^[^\:]*").NextMatch.ToString
        ' The first item that matches both parts wins. If nothing matches, the loop ends and the
        ' function returns the default False, leaving RetInfo as the caller passed it.
        For Each item As OPInfo In GetOPInfoList()
            If item.RoleId = RoleId And item.Dtb = Dtb Then
                RetInfo = item
                Return True
            End If
        Next
    End Function

#If Not Silverlight Then
#Region "Criteria"
    ' You can add parameters to the Criteria object
    ' For example you could implement filters or ranges
    ' to limit the data returned from the fetch.
    <Serializable()> _
    Private Class FilterCriteria

    End Class

    Private Overloads Sub DataPortal_Fetch(ByVal criteria As FilterCriteria)
        ' The list is unlocked and change events are paused while rows are added, because a
        ' read-only list rejects Add. Both settings are restored after the connection closes.
        RaiseListChangedEvents = False
        IsReadOnly = False
        Using cn As New SqlConnection(SysDB.LanletecConnection)
            cn.Open()
            ExecuteFetch(cn, criteria)
        End Using
        IsReadOnly = True
        RaiseListChangedEvents = True
    End Sub

    Private Sub ExecuteFetch(ByVal cn As SqlConnection, ByVal criteria As FilterCriteria)
        Using cm As SqlCommand = cn.CreateCommand
            cm.CommandType = CommandType.Text
            cm.CommandText = <Script>SELECT * FROM [dbo].[SSINSTAL] WHERE [INS_TB] = &apos;POP&apos;</Script>.Value

            Using sdr As New SafeDataReader(cm.ExecuteReader)
                While sdr.Read()
                    ' Each reader row becomes one OPInfo, in the order the query returns them.
                    Me.Add(OPInfo.GetOPInfo(sdr))
                End While
            End Using
        End Using
    End Sub
#End Region

#End If

#End Region
End Class
