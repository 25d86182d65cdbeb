Imports Csla, Csla.Data, velvatix.Helper
Imports System.Data.SqlClient
Imports System.Collections.Generic

Namespace SQLBuilder
    ''' <summary>
    ''' Read-only list of alias-to-origin pairs. It is loaded once from an XML string resource and
    ''' kept in a shared cache. The cache is reused until InvalidateCache clears it.
    ''' </summary>
    <Serializable()> _
    Class Aliases
        Inherits NameValueListBase(Of String, String)

#Region " Business Methods "

        ''' <summary>
        ''' Resource key, upper-cased where it is used. Each "row" element in the resource text adds
        ''' one pair, taking the key from its "alias" attribute and the value from its "origin"
        ''' attribute.
        ''' </summary>
        Private Const AliasDefinition As String = "_ALIAS"
        Private Const XML_Row As String = "row"
        Private Const XML_Alias As String = "alias"
        Private Const XML_Origin As String = "origin"

        Private Shared _list As Aliases

        Private Sub New()
        End Sub

        Public Shared Function GetAliases() As Aliases
            If _list Is Nothing Then
                _list = DataPortal.Fetch(Of Aliases)(New NameValueListBase(Of String, String).Criteria(GetType(Aliases)))
            End If
            Return _list
        End Function

        Public Shared Sub InvalidateCache()
            _list = Nothing
        End Sub

        ''' <summary>
        ''' Given an alias from user's point of view, and return the actural Origin column value
        ''' </summary>
        ''' <param name="_alias">the alias given by user</param>
        ''' <returns>original value of the schema</returns>
        Friend Shared Function GetOriginFromAlias(ByVal _alias As String) As String
            ' An unknown alias passes through unchanged: for example, "X" with no matching row
            ' returns "X".
            If GetAliases.ContainsKey(_alias) Then
                Return GetAliases.Value(_alias)
            End If
            Return _alias
        End Function
        ''' <summary>
        ''' Fetches the list.
        ''' </summary>
        <RunLocal()> _
        Protected Overrides Sub DataPortal_Fetch(ByVal criteria As Object)
            ' The list has to be writable and silent while ExecuteFetch adds pairs. After loading,
            ' it is locked again and change events are turned back on.
            RaiseListChangedEvents = False
            IsReadOnly = False
            ExecuteFetch(criteria)
            IsReadOnly = True
            RaiseListChangedEvents = True
        End Sub

        Private Sub ExecuteFetch(ByVal criteria As Object)
            Dim TheCode As String = String.Empty
            Dim TheName As String = String.Empty

            Try
                Using StrsStream As New IO.StringReader(CStr(My.Resources.ResourceManager.GetObject(AliasDefinition.ToUpper)))
                    Using Reader As New System.Xml.XmlTextReader(StrsStream)
                        ' With no resolver, the reader does not fetch external entities or DTDs
                        ' while parsing.
                        Reader.XmlResolver = Nothing
                        While Reader.Read
                            ' Only elements named "row" count. A missing attribute gives Nothing
                            ' for that half of the pair.
                            If Reader.NodeType = Xml.XmlNodeType.Element And Reader.Name = XML_Row Then
                                TheCode = Reader.GetAttribute(XML_Alias)
                                TheName = Reader.GetAttribute(XML_Origin)
                                Me.Add(New NameValuePair(TheCode, TheName))
                            End If
                        End While
                    End Using
                End Using
            Catch ex As Exception
                ' Any failure, such as a missing resource or malformed XML, becomes a generic
                ' exception naming the resource key. The original exception is not attached.
                Throw New Exception("Can not read schema " & AliasDefinition.ToUpper)
            End Try
        End Sub


#End Region

    End Class


End Namespace
