' Maps permission action ids to their positions in the permission string, read from an XML
' resource and cached in a shared list that InvalidateCache clears. Position normalises an action
' and, when it is not listed, walks up its Family chain. Permission uses the result as an offset
' into a user's permission data, and PermissionInfoList pairs each entry with the current user's
' answer from Permission.isPermited.
Imports System.Xml.Linq
Imports Csla
Imports velvatix.Helper
Imports System.Text.RegularExpressions

<System.Serializable()> _
Public Class OPDictionary
    Inherits NameValueListBase(Of String, Integer)

    Friend Const RES_OPDictionary = "OPDictionary"
    Public Const XML_Pos = "pos"
    Public Const XML_Id = "id"
    Public Const XML_Group = "group"
    Public Const XML_Module = "module"
    Public Const XML_Function = "function"
    Public Const XML_Action = "action"

#Region "Caching Methods"
    Public Shared Function Position(ByVal action As String) As Integer
        Dim command As String = String.Empty
        ' Keys are stored upper-cased and Position does not upper-case its input, so callers pass
        ' an upper-cased action as Permission does; the COPY to CREATE replace is case-sensitive
        ' and relies on that too, so "SALES.ORDER.COPY.VIEW" becomes "SALES.ORDER.CREATE".
        command = Regex.Replace(action, "\.View$|\.Query$|\.First$|\.Last$|\.Next$|\.Previous$", String.Empty, RegexOptions.IgnoreCase).Trim
        command = Regex.Replace(command, "Copy".ToUpper, "Create".ToUpper).Trim
        command = Regex.Replace(command, "\.$", String.Empty)
        If GetList.ContainsKey(command) Then
            Return GetList.Value(command)
        ElseIf command.hasFamily Then
            Return Position(command.Family)
        Else
            Return 0 '0 = not available yet
        End If
    End Function

    Public Shared Sub InvalidateCache()
        mList = Nothing
    End Sub
    
    Public Shared Function Dictionary() As String
        Return My.Resources.OPDictionary
    End Function

    Private Shared mList As OPDictionary
    Private Shared Function GetList() As OPDictionary
        If mList Is Nothing Then
            ' Loaded on first use; the same list serves every caller until InvalidateCache sets it
            ' back to Nothing.
            mList = DataPortal.Fetch(Of OPDictionary)(New Criteria(GetType(OPDictionary)))
        End If
        Return mList
    End Function


    Public Shared Function PermissionInfoList() As List(Of PermissionInfo)
        Dim infos As New List(Of PermissionInfo)
        For Each pair As NameValuePair In GetList()
            ' LookUp holds the position as text, and Description holds "True" or "False" from the
            ' permission check for that key.
            infos.Add(New PermissionInfo() With {._code = pair.Key, ._lookUp = CStr(pair.Value), ._description = CStr(Permission.isPermited(pair.Key))})
        Next
        Return infos
    End Function
#End Region

    Private Sub New()
    End Sub

#Region " Data Access "
    <Serializable()> _
    Private Class FilterCriteria

    End Class

    <RunLocal()> _
    Protected Overloads Overrides Sub DataPortal_Fetch(ByVal criteria As Object)
        RaiseListChangedEvents = False
        IsReadOnly = False
        Try
            Dim xelem As XElement = XElement.Parse(My.Resources.OPDictionary)
            Dim query = From ele In xelem.Descendants Select New With { _
                .pos = ele.AttributeValue(XML_Pos), _
                .id = ele.AttributeValue(XML_Id)}
            For Each menu In query
                ' The first element with a given id wins; CInt throws on a missing or non-numeric
                ' pos, which is logged and rethrown wrapped.
                If Not Me.ContainsKey(menu.id.ToUpper.Trim) Then Add(New NameValuePair(menu.id.ToUpper.Trim, CInt(menu.pos)))
            Next
        Catch ex As Exception
            TextLogger.Log(ex)
            Throw New System.Exception("Error reading permission Dictionary", ex)
        End Try
        IsReadOnly = True
        RaiseListChangedEvents = True
    End Sub

#End Region

End Class
