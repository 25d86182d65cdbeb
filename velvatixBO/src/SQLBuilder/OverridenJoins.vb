' Loads, caches, edits and saves the overridden-join lookups of the current business entity.
' GetJoins reads the stored text once, parses its row elements into the shared dictionary and
' reloads whenever the entity code in context changes. AddNewJoin and RemoveJoin change that
' cached dictionary in place, then SaveJoins writes all of it back with a single update-or-insert
' script. After writing, this cache and the QDAInfoList cache are cleared, so the next read comes
' from the database. GetSubFields turns the joins of one table into row elements with the table,
' node, name and type attributes that QDAFields also uses.
Imports velvatix.Helper
Imports velvatix.Helper.Context
Imports system.Xml
Imports System.Xml.Linq
Imports System.Linq
Namespace SQLBuilder
    ''' <summary>
    ''' Per business entity cache of overridden joins. The key is the lookup and the value is the
    ''' fromcode. It is stored as compressed XML in one velvatix_RFMSC row, keyed by the OVJ table
    ''' code and the OverridenJoins key field.
    ''' </summary>
    Public Class OverridenJoins
        ''' <summary>
        ''' Shared by the whole process, so only one business entity's joins are cached at a time;
        ''' _DTB records which entity they belong to.
        ''' </summary>
        Private Shared _dic As Dictionary(Of String, String)
        Private Const _TBL As String = "OVJ"
        Private Const _KEY As String = "OverridenJoins"
        Private Shared _DTB As String = String.Empty

        Public Shared Function GetJoins() As Dictionary(Of String, String)
            ' Reloads on the first call, after InvalidateCache, or when the entity changes: if the
            ' cache was filled for "A" and the context now holds "B", it is rebuilt for "B".
            If _dic Is Nothing OrElse Not _DTB.Equals(velvatixContext.CurrentBECode) Then
                ' _DTB must be set before GetJoinsText, because the query reads _DTB and not the
                ' context.
                _DTB = velvatixContext.CurrentBECode
                _dic = New Dictionary(Of String, String)
                Try
                    Dim s As String = GetJoinsText()
                    If Not String.IsNullOrEmpty(s) Then
                        Dim X As Xml.Linq.XElement
                        X = Xml.Linq.XElement.Parse(s)
                        ' Descendants finds row elements at any depth. A row with a missing
                        ' attribute gets Nothing for it, which is then checked by IsValid.
                        For Each row As XElement In X.Descendants(XName.Get("row"))
                            Dim join As AddinJoin
                            join = New AddinJoin
                            join._fromcode = row.@fromcode
                            join._lookup = row.@lookup
                            ' Rows that fail IsValid, or repeat a lookup already read, are dropped.
                            If join.IsValid AndAlso Not _dic.ContainsKey(join._lookup) Then _dic.Add(join._lookup, join._fromcode)
                        Next
                    End If
                Catch ex As Exception
                    ' Parse errors are logged and rethrown. Nothing stays cached, so no partial
                    ' result is read or saved over the stored joins.
                    _dic = Nothing
                    TextLogger.Log("Error when parsing Overriden Joins")
                    TextLogger.Log(ex)
                    Throw
                End Try
            End If
            Return _dic
        End Function

        Public Shared Function GetSubFields(ByVal table As String) As List(Of XElement)
            Dim result As New List(Of XElement)
            Dim shared_scripts As String = String.Empty
            For Each kvp As KeyValuePair(Of String, String) In GetJoins()
                ' Each key whose Root equals the table, compared case-sensitively, produces one
                ' row with type "S".
                If kvp.Key.Root.Equals(table) Then
                    Dim row As XElement
                    ' The name is "Link to" joined directly to the Leaf, with no space between
                    ' them.
                    row = <row table=<%= table %> node=<%= kvp.Key.Leaf %> name=<%= "Link to" & kvp.Key.Leaf %> type="S"/>
                    result.Add(row)
                End If
            Next
            Return result
        End Function

        Public Shared Function GetJoinDesign(ByVal joinId As String) As String
            ' Joins is checked first, so an entry there hides an overridden join with the same id.
            ' When neither has the id, the result is an empty string.
            If Joins.GetJoins.ContainsKey(joinId) Then
                Return Joins.GetJoins.Value(joinId)
            ElseIf GetJoins.ContainsKey(joinId) Then
                Return GetJoins()(joinId)
            Else
                Return String.Empty
            End If
        End Function

        Public Shared Sub AddNewJoin(ByVal Key As String, ByVal Value As String)
            Dim dic As Dictionary(Of String, String)
            dic = GetJoins()
            If dic.ContainsKey(Key) Then
                ' An unchanged value returns before any database write.
                If dic(Key) = Value Then
                    Return
                End If
                dic(Key) = Value
            Else
                dic.Add(Key, Value)
            End If
            SaveJoins(dic)
        End Sub

        Public Shared Sub RemoveJoin(ByVal Key As String)
            Dim dic As Dictionary(Of String, String)
            dic = GetJoins()
            If dic.ContainsKey(Key) Then
                dic.Remove(Key)
            End If
            ' SaveJoins runs even when the key was absent, so the stored row is rewritten with the
            ' same content.
            SaveJoins(dic)
        End Sub

        Public Shared Sub InvalidateCache()
            ' Only the dictionary is cleared. _DTB keeps its value, and the next GetJoins reloads
            ' because _dic is Nothing.
            _dic = Nothing
        End Sub

        Private Shared Function GetJoinsText() As String
            ' Single quotes are doubled because the value is placed inside SQL text. Nothing
            ' becomes empty.
            Dim dtb As String = If(_DTB, String.Empty).Replace("'", "''")
            Dim script As XElement
            script = <Script>SELECT [PSM_DATA] FROM [dbo].velvatix_RFMSC WHERE [VELVATIX_DB]='<%= dtb %>' AND [VELVATIX_TB]='<%= _TBL %>' AND [KEY_FIELDS]='<%= _KEY %>'</Script>
            ' The scalar defaults to "", and the result is decompressed. GetJoins treats empty
            ' text as having no joins.
            Return Compressor.Decompress(SQLCommander.GetScalarString(script.Value, ""))
        End Function

        Private Shared Sub SaveJoins(ByVal dic As Dictionary(Of String, String))
            If dic Is Nothing Then Return
            Dim dicstring As XElement
            Dim x As XElement
            Dim s As String
            Dim dtb As String = If(_DTB, String.Empty).Replace("'", "''")
            ' Writes the same fromcode and lookup attributes that GetJoins reads, so a save
            ' followed by a load gives back the same pairs. The XML literal escapes the attribute
            ' values.
            dicstring = <joins><%= From node In dic Select <row fromcode=<%= node.Value %> lookup=<%= node.Key %>/> %></joins>
            s = Compressor.Compress(dicstring.ToString)
            ' Updates the row when one exists for this entity, table code and key field. Otherwise
            ' it inserts one with an empty LOOKUP. Both branches put the compressed text in an N''
            ' literal.
            x = <Script>
IF EXISTS(SELECT [VELVATIX_DB], [VELVATIX_TB], [KEY_FIELDS] FROM [dbo].[velvatix_RFMSC] WHERE [VELVATIX_DB] = '<%= dtb %>' AND [VELVATIX_TB] = '<%= _TBL %>' AND [KEY_FIELDS] = '<%= _KEY %>')
BEGIN
	UPDATE [dbo].[velvatix_RFMSC] SET
        [UPDATED] = '<%= Today.ToSunDate %>',
		[PSM_DATA] = N'<%= s %>'
	WHERE
		[VELVATIX_DB] = '<%= dtb %>'
		AND [VELVATIX_TB] = '<%= _TBL %>'
		AND [KEY_FIELDS] = '<%= _KEY %>'
END
ELSE
BEGIN
	INSERT INTO [dbo].[velvatix_RFMSC] (
		[VELVATIX_DB],
		[VELVATIX_TB],
		[KEY_FIELDS],
		[LOOKUP],
		[UPDATED],
		[PSM_DATA]
	) VALUES (
		'<%= dtb %>',
	    '<%= _TBL %>',
		'<%= _KEY %>',
		'',
		'<%= Today.ToSunDate %>',
		N'<%= s %>'
	)
END
</Script>
            SQLCommander.RunInsertUpdate(x.Value, "", 0)
            ' The row is written before either cache is cleared, so the next read sees the stored
            ' state.
            InvalidateCache()
            QDAInfoList.InvalidateCache()
        End Sub
    End Class
End Namespace
