' Answers whether the current user may perform an action by reading one character of the role's
' permission string. isPermited settles shortcuts and the super-user first, then turns the action
' into an index through OPDictionary and the start of the _data field in the OP schema, and reads
' "Y" or "N" at that index from MyPermission. MyPermission keeps the fetched list in the client
' context and refetches when the DTB context value changes. DataPortal_Fetch reads the role's rows
' for that DTB and falls back to rows with an empty DTB.
Imports Csla
Imports System.Data.SqlClient
Imports velvatix.Helper

<System.Serializable()> _
Public Class Permission
    Inherits NameValueListBase(Of Integer, String)
    Private Const OPSchema = "OPSchema"

#Region "Caching Methods"
    Public Shared Function isPermited(ByVal action As String) As Boolean
        ' These shortcuts return True before the principal is read, so they hold even when no one
        ' is logged in.
        If action.Equals("FreeAccess", StringComparison.OrdinalIgnoreCase) Then
            Return True
        ElseIf action.Contains("ZoomIn") Then
            Return True
        ElseIf action.Contains("ZoomOut") Then
            Return True
        End If
        Dim current As velvatixPrincipal = ApplicationContext.ClientContext.Item("_Principal_")
        If current.Identity.Name = "VELVATIX" Then
            Return SuperUserPermission.isPermited(action)
        End If
        ' An empty action is decided by the character at index 0 alone.
        If String.IsNullOrEmpty(action) Then
            Return MyPermission.Value(0) = "Y"
        End If
        action = action.ToUpper.Trim
        ' Also denies every action reaching this point unless the login step has set the DTB
        ' context value to "***".
        If action.MatchesRegExp("\.PS\.|\.UsrMan\.", True) OrElse ApplicationContext.ClientContext.Item("DTB") <> "***" Then Return False
        Dim ClassStart As Integer = ClassSchema(Of OP).FieldStart("_data")
        Dim pos As Integer = OPDictionary.Position(action)
        If pos <> 0 Then
            ' Shifts the dictionary position by the field start: with _data starting at 11 and
            ' position 4 the index is 14. A position of 0 stays 0, so an unlisted action reads
            ' index 0.
            pos = pos + (ClassStart - 1)
        End If
        If MyPermission.ContainsKey(pos) Then
            Dim ret As String = MyPermission.Value(pos)
            If ret = "Y" Then
                Return True
            ElseIf ret = "N" Then
                Return False
            End If
        End If
        ' A character other than "Y" or "N", or an index past the data, falls back to the family's
        ' answer; with no family the function ends and returns False, the Boolean default.
        If hasFamily(action) Then
            Return isPermited(Family(action))
        End If
    End Function

    Private Sub New()
    End Sub

    Private Shared _DTB As String = String.Empty
    Private Shared Function MyPermission() As Permission
        Dim list As Permission = ApplicationContext.ClientContext.Item("_Permission_")
        ' _DTB is shared across the process while the list sits in the client context; a change of
        ' DTB forces a refetch for the current user's role.
        If (list Is Nothing) OrElse _DTB <> ApplicationContext.ClientContext.Item("DTB") Then
            _DTB = CStr(ApplicationContext.ClientContext.Item("DTB"))
            Dim currentUser As OD
            currentUser = OD.GetOD(Context.velvatixContext.CurrentUserCode())
            Dim roleId As String = currentUser.RoleId
            Dim crit As New FilterCriteria
            crit._DTB = _DTB
            crit._OG = roleId
            list = DataPortal.Fetch(Of Permission)(crit)
            ApplicationContext.ClientContext.Item("_Permission_") = list
        End If
        Return list
    End Function


    Public Shared Sub InvalidateCache()
        ApplicationContext.ClientContext.Item("_Permission_") = Nothing
    End Sub
#End Region


#Region " Data Access "
    <System.Serializable()> _
    Protected Class FilterCriteria
        Public _DTB As String = String.Empty
        Public _OG As String = String.Empty
        Public Sub New()
        End Sub
    End Class

    Protected Overloads Sub DataPortal_Fetch(ByVal criteria As FilterCriteria)
        RaiseListChangedEvents = False
        IsReadOnly = False
        Using cn As New SqlConnection(Database.LanletecConnection)
            cn.Open()
            ' Read_SUN_DATA reports whether any row matched, so the empty-DTB rows are read only
            ' when the DTB-specific query returned none.
            If Not Read_SUN_DATA(criteria._OG, criteria._DTB, cn) Then
                Read_SUN_DATA(criteria._OG, String.Empty, cn)
            End If
        End Using
        IsReadOnly = True
        RaiseListChangedEvents = True
    End Sub
    Private Function Read_SUN_DATA(ByVal pOG As String, ByVal pDTB As String, ByVal cn As SqlConnection) As Boolean
        Dim Found As Boolean = False
        Using cm As SqlCommand = cn.CreateCommand
            cm.CommandType = CommandType.Text
            cm.CommandText = _
            <Script>
                    SELECT SUN_DATA FROM SSINSTAL
                    WHERE INS_TB='POP' AND substring(INS_KEY,1,5)=@OG AND substring(INS_KEY,6,3)=@DTB
                    ORDER BY INS_KEY ASC
                </Script>.Value.Trim
            cm.Parameters.AddWithValue("@OG", If(pOG, String.Empty))
            cm.Parameters.AddWithValue("@DTB", If(pDTB, String.Empty))
            Dim _data As String = String.Empty
            Using dr As New Csla.Data.SafeDataReader(cm.ExecuteReader)
                While dr.Read
                    Found = True
                    ' Rows are joined in INS_KEY order into one string, and each character then
                    ' becomes an entry keyed by its 0-based index, so "YN" gives 0 to "Y" and 1 to
                    ' "N".
                    _data = _data & dr.GetString("SUN_DATA")
                End While
                If Not String.IsNullOrEmpty(_data) Then
                    For i As Integer = 0 To _data.Length - 1
                        Add(New NameValueListBase(Of Integer, String).NameValuePair(i, _data.Substring(i, 1)))
                    Next
                End If
            End Using
        End Using
        Return Found
    End Function
#End Region


End Class
