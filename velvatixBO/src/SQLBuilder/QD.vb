Imports Csla.Data
Imports velvatix
Imports velvatix.Helper
Imports velvatix.Helper.Context
Imports System.ComponentModel
Imports System.Text.RegularExpressions
Imports Csla.Validation
Imports System.Data.SqlClient
Imports System.Data
Imports System.Text
Imports System.Xml.Linq

Namespace SQLBuilder


    ''' <summary>
    ''' Holds one query definition as a Csla editable business object: a list of selected output
    ''' fields, a list of filter fields, a source code in AnalQ0 and optional hand-written SQL in
    ''' SQLText. Extract drives the run path: IsValidForSQL gates it, and BuildSQL takes from
    ''' GetMySQLText either the stored SQL or a statement assembled by the Build* methods, which
    ''' write the shared clause fields. BuildSQL then swaps in database and ledger codes, Extract
    ''' substitutes @-parameters and runs the SQL, and DecorateTable and AddFormularColumns
    ''' post-process the resulting DataTable. Definitions move in and out as XML through NewQD,
    ''' GetQD and ToXElement, and persist through the data portal methods; Save first packs long
    ''' filter values, filter flags and ordering into HeaderText, and GetQD unpacks them after a
    ''' fetch. Layout and default report code are read and written directly by short SQL scripts
    ''' outside the data portal.
    ''' </summary>
    <Serializable()> _
    Public Class QD
        Inherits Csla.BusinessBase(Of QD)
        Implements IGenPartObject, iVariableBag

        ''' <summary>
        ''' Marker written into a filter's _filterTo by InsertAdhocParameters just before that
        ''' filter is removed because its @-parameter no longer appears in the SQL text.
        ''' </summary>
        Public Const _Obsolete As String = "Obsolete"

        Private Const STR_ORDERBY As String = "ORDER BY "
        Private Const STR_QD As String = "QD"

        ''' <summary>
        ''' Each Build* method resets its own clause field and stores its result here. GetMySQLText
        ''' joins the five in SELECT, FROM, WHERE, GROUP BY, ORDER BY order, and _cachedSQLText
        ''' keeps the joined text for calls that pass QDChanged = False.
        ''' </summary>
        Private SelectClause As String = String.Empty
        Private FromClause As String = String.Empty
        Private GroupByClause As String = String.Empty
        Private WhereClause As String = String.Empty
        Private OrderByClause As String = String.Empty
        Private _cachedSQLText As String = String.Empty
        ''' <summary>
        ''' When True, BuildGROUPBY emits a GROUP BY over the plain selected fields even if no field
        ''' carries an aggregate; DoGrouping stops with a business rule if any selected field also
        ''' has a text or image lookup type.
        ''' </summary>
        Public _doGrouping As Boolean = False
        ''' <summary>
        ''' Chooses the output column names in BuildSELECT: True uses each field's MyAlias, False
        ''' its MyCode.
        ''' </summary>
        Public _Description_As_Output_Alias As Boolean
        ''' <summary>
        ''' Set from the current context in the constructor and used as the database key for the
        ''' stored-procedure fetch, the insert/update parameters and the delete scripts;
        ''' GetDefaultRDCode and SaveQD_As_SYSTM also filter by it.
        ''' </summary>
        Friend _DTB As String = String.Empty
        ''' <summary>
        ''' Set only by the XML import in NewQD; BuildSQL uses them as the database and ledger
        ''' placeholder values when the caller passes none, ahead of the context values.
        ''' </summary>
        Public _XL_DTB As String = String.Empty
        Public _XL_LDG As String = String.Empty
        ''' <summary>
        ''' Code of the query this one was derived from: SaveQD_As_SYSTM sets it,
        ''' PackingDataIntoHeader stores it in the Hdr XML, and GetQD reads it back from the
        ''' OriginalQdId element.
        ''' </summary>
        Public _originalQdId As String = String.Empty
        Private _descriptn As String = String.Empty

        ''' <summary>
        ''' Marks every filter and selected field as old, then the query itself through Csla's
        ''' MarkOld, so an object built from XML or cloned is treated as already persisted. Shadows
        ''' hides any base member with this name rather than overriding it.
        ''' </summary>
        Public Shadows Sub IamOld()
            For Each filter In Filters
                filter.IamOld()
            Next
            For Each fld In Selected
                fld.IamOld()
            Next
            MarkOld()
        End Sub

        ''' <summary>
        ''' Builds a query from one QD element in the layout ToXElement writes. The code goes to the
        ''' data-portal create, the other attributes go to the properties, and then each Filter and
        ''' Selection descendant becomes a Field. Descendants also finds elements nested at any
        ''' depth, not only direct children.
        ''' </summary>
        Public Shared Function NewQD(ByVal pXElement As XElement) As QD

            Dim _result As QD = NewQD(StrUtilities.DNz(pXElement.@Code, String.Empty))
            _result.Descriptn = StrUtilities.DNz(pXElement.@Descriptn, String.Empty)

            ' DTB and LDG go into _XL_DTB and _XL_LDG, not into _DTB, and fall back to the current
            ' context codes so that BuildSQL has a value for XXX and LLL.
            _result._XL_DTB = StrUtilities.DNz(pXElement.@DTB, velvatixContext.CurrentBECode())
            _result._XL_LDG = StrUtilities.DNz(pXElement.@LDG, velvatixContext.CurrentLDG())
            _result.AnalQ0 = StrUtilities.DNz(pXElement.@AnalQ0, String.Empty)
            _result.AnalQ1 = StrUtilities.DNz(pXElement.@AnalQ1, String.Empty)
            _result.AnalQ2 = StrUtilities.DNz(pXElement.@AnalQ2, String.Empty)
            _result.AnalQ3 = StrUtilities.DNz(pXElement.@AnalQ3, String.Empty)
            _result.AnalQ4 = StrUtilities.DNz(pXElement.@AnalQ4, String.Empty)
            _result.AnalQ5 = StrUtilities.DNz(pXElement.@AnalQ5, String.Empty)
            _result.AnalQ6 = StrUtilities.DNz(pXElement.@AnalQ6, String.Empty)
            _result.AnalQ7 = StrUtilities.DNz(pXElement.@AnalQ7, String.Empty)
            _result.AnalQ8 = StrUtilities.DNz(pXElement.@AnalQ8, String.Empty)
            _result.Layout = StrUtilities.DNz(pXElement.@Layout, String.Empty)

            ' Imported SQL text is accepted only when the current user code equals the built-in
            ' super-user code also checked in CanWriteSQL; anyone else importing an element with a
            ' non-empty SQLText attribute gets a business-rule stop and nothing is returned.
            Dim b64Text = StrUtilities.DNz(pXElement.@SQLText, String.Empty)
            If Not String.IsNullOrEmpty(b64Text) Then
                If velvatixContext.CurrentUserCode = "VELVATIX" Then
                    _result.SQLText = b64Text

                Else
                    ExceptionThower.BusinessRuleStop("Only SuperUser can transfer in SQL query")
                End If
            End If


            _result.HeaderText = StrUtilities.DNz(pXElement.@HeaderText, String.Empty)
            _result.FooterText = StrUtilities.DNz(pXElement.@FooterText, String.Empty)

            For Each element As XElement In From el In pXElement.Descendants("Filter")

                ' The FType attribute is passed as the Field's lookup type, matching ToXElement,
                ' which writes f.LookUp into FType, so a round trip keeps the type.
                Dim fld As New velvatix.BO.SQLBuilder.Field("", element.@Code, "", element.@FType, False)
                fld.FilterFrom = element.@FilterFrom
                fld.FilterTo = element.@FilterTo
                ' A missing flag attribute becomes the text of False before CBool, so only a value
                ' that converts to True turns the flag on. A value CBool cannot parse throws, and
                ' through NewQDs that aborts the import of this query.
                fld._IsFixFilter = CBool(StrUtilities.DNz(element.@<_IsFixFilter>, CStr(False)))
                fld._forcedAND = CBool(StrUtilities.DNz(element.@<_forcedAND>, CStr(False)))
                ' AddFilter clones its argument once more, so the list holds a clone of the clone
                ' and fld itself is never stored.
                _result.AddFilter(fld.CloneFilter)
            Next

            For Each element As XElement In From el In pXElement.Descendants("Selection")
                Dim selectedField As New velvatix.BO.SQLBuilder.Field(
                                    element.@Agregate,
                                    element.@Code,
                                    element.@Description,
                                    element.@FType, False)

                With selectedField
                    ' Numeric attributes default to 0 when absent, and a non-numeric value makes
                    ' CInt throw. OrderBy keeps its sign, which BuildORDERBY reads as the sort
                    ' direction.
                    .SubFieldStart = CInt(StrUtilities.Nz(element.@SubFieldStart, CStr(0)))
                    .SubFieldLen = CInt(StrUtilities.Nz(element.@SubFieldLen, CStr(0)))
                    .Expression = StrUtilities.Nz(element.@Expression, String.Empty)

                    .OrderBy = CInt(StrUtilities.Nz(element.@OrderBy, CStr(0)))
                    ._reversedSum = CBool(StrUtilities.Nz(element.@<_reversedSum>, CStr(False)))
                End With
                _result.AddSelectedField(selectedField)
            Next

            Return _result

        End Function

        ''' <summary>
        ''' Turns an imported definition into one that looks fetched. Rules are checked while the
        ''' object is still new, then IamOld marks it and its children old, so a later Save goes to
        ''' DataPortal_Update instead of DataPortal_Insert.
        ''' </summary>
        Public Shared Function GetQD(ByVal element As XElement) As QD
            Dim _result As velvatix.BO.SQLBuilder.QD = NewQD(element)
            _result.ValidationRules.CheckRules()
            _result.IamOld()
            Return _result

        End Function

        ''' <summary>
        ''' Imports every QD element anywhere in the document; a Nothing document gives an empty
        ''' list. The first element whose import throws stops the loop, and the new exception
        ''' carries that element's Code attribute plus the inner message, but not the original
        ''' exception object.
        ''' </summary>
        Friend Shared Function NewQDs(ByVal pXDoc As XDocument) As List(Of QD)
            Dim _result As List(Of QD) = New List(Of QD)

            If pXDoc Is Nothing Then Return _result

            For Each element As XElement In From el In pXDoc.Descendants(STR_QD)

                Try
                    Dim _new As QD = NewQD(element)
                    If Not _new Is Nothing Then _result.Add(_new)

                Catch ex As Exception
                    Throw New Exception("Import query " + element.@Code + " failed. " + ex.Message)
                End Try


            Next

            Return _result

        End Function

        ''' <summary>
        ''' An empty name or a missing file stops with a business rule before XDocument.Load is
        ''' tried; malformed XML surfaces as the exception thrown by Load.
        ''' </summary>
        Public Shared Function NewQDs(ByVal IFileName As String) As List(Of QD)
            If String.IsNullOrEmpty(IFileName) Then ExceptionThower.BusinessRuleStop("File name is empty")
            If Not My.Computer.FileSystem.FileExists(IFileName) Then ExceptionThower.BusinessRuleStop("File Not Found")
            Dim xdoc As XDocument = XDocument.Load(IFileName)
            Return NewQDs(xdoc)
        End Function

        ''' <summary>
        ''' Serializes the definition to the element NewQD reads. DTB and LDG come from the
        ''' arguments, not from _DTB or _XL_DTB, so both attributes are empty unless the caller
        ''' supplies them, and NewQD then falls back to the context. Each filter and selected field
        ''' becomes a child element carrying its flags, so an export followed by an import rebuilds
        ''' both lists.
        ''' </summary>
        Public Function ToXElement(Optional ByVal pDTB As String = "", Optional ByVal pLDG As String = "") As XElement
            Dim _result As XElement = <QD Code=<%= QdId %>
                                          Descriptn=<%= Descriptn %>
                                          DTB=<%= pDTB %>
                                          LDG=<%= pLDG %>
                                          AnalQ0=<%= AnalQ0 %>
                                          AnalQ1=<%= AnalQ1 %>
                                          AnalQ2=<%= AnalQ2 %>
                                          AnalQ3=<%= AnalQ3 %>
                                          AnalQ4=<%= AnalQ4 %>
                                          AnalQ5=<%= AnalQ5 %>
                                          AnalQ6=<%= AnalQ6 %>
                                          AnalQ7=<%= AnalQ7 %>
                                          AnalQ8=<%= AnalQ8 %>
                                          AnalQ9=<%= _analQ9 %>
                                          Layout=<%= Layout %>
                                          SQLText=<%= SQLText %>
                                          HeaderText=<%= HeaderText %>
                                          FooterText=<%= FooterText %>>
                                          <%= From f In Filters
                                              Select <Filter Code=<%= f.Code %>
                                                         Description=<%= f.Description %>
                                                         FType=<%= f.LookUp %>
                                                         FilterFrom=<%= f.FilterFrom %>
                                                         FilterTo=<%= f.FilterTo %>
                                                         _IsFixFilter=<%= f._IsFixFilter %>
                                                         _forcedAND=<%= f._forcedAND %>/> %>
                                          <%= From f In Selected
                                              Select <Selection Code=<%= f.Code %>
                                                         Description=<%= f.Description %>
                                                         FType=<%= f.LookUp %>
                                                         SubFieldStart=<%= f.SubFieldStart %>
                                                         SubFieldLen=<%= f.SubFieldLen %>
                                                         Agregate=<%= f.Agregate %>
                                                         Expression=<%= f.Expression %>
                                                         OrderBy=<%= f.OrderBy %>
                                                         _reversedSum=<%= f._reversedSum %>/> %>
                                      </QD>

            Return _result

        End Function

        ''' <summary>
        ''' Builds one message text for the UI. An empty Selected list adds a localized line, and
        ''' each broken rule adds its property name followed directly by its description, with no
        ''' separator. The filter list then appends its own messages, and an empty result means
        ''' nothing was found.
        ''' </summary>
        Public Function GetBrokenRuleMessage() As String

            Dim _result As String = String.Empty
            If Selected Is Nothing OrElse Selected.Count = 0 Then
                _result &= ResStr("Selection for output is not defined") & Environment.NewLine
            End If

            For Each brkRule As BrokenRule In Me.BrokenRulesCollection
                _result &= String.Format("{0}{1}", brkRule.Property, brkRule.Description)
            Next
            If Not Filters Is Nothing Then _result &= Filters.GetBrokenRuleMessage
            Return _result

        End Function

        ''' <summary>
        ''' Gates SQL generation and Extract. With stored SQLText only the filters must be valid,
        ''' because the selected list is not used to build the SQL. Otherwise both lists must exist
        ''' and be valid, and Selected must hold at least one field.
        ''' </summary>
        Public ReadOnly Property IsValidForSQL() As Boolean
            Get
                If Not String.IsNullOrEmpty(_SQLText) Then Return _filters.IsValid
                If _selected Is Nothing Then Return False
                If _filters Is Nothing Then Return False
                Return (_filters.IsValid AndAlso _
                        _selected.IsValid AndAlso _
                       (_selected.Count > 0))
            End Get

        End Property

        ''' <summary>
        ''' Writes a SELECT list from the selected fields in list order, using AgregateMe for each
        ''' column expression. Expression fields are computed later by AddFormularColumns, and ad
        ''' hoc fields are skipped as well. Returns and stores an empty string when nothing is
        ''' selected.
        ''' </summary>
        Private Function BuildSELECT() As String
            SelectClause = String.Empty

            If _selected.Count <= 0 Then Return String.Empty

            Dim sb As New StringBuilder
            Dim FieldAliases As Dictionary(Of String, Integer)
            Dim FieldAliasName As String

            sb.Append("SELECT ")
            sb.Append(Environment.NewLine)

            FieldAliases = New Dictionary(Of String, Integer)

            For i As Integer = 0 To _selected.Count - 1

                Dim FldMy As Field = _selected.Item(i)
                ' Duplicate output names get a numeric suffix: for three fields all named AMT the
                ' first stays AMT, the second raises the counter from 0 to 1 and becomes AMT1, and
                ' the third becomes AMT2. Counting runs before the expression check below, so an
                ' expression field named AMT still pushes the next real AMT to AMT1.
                FieldAliasName = If(_Description_As_Output_Alias, _selected.Item(i).MyAlias, _selected.Item(i).MyCode)

                If Not String.IsNullOrEmpty(FieldAliasName) Then
                    If FieldAliases.ContainsKey(FieldAliasName) Then
                        FieldAliases(FieldAliasName) += 1
                        FieldAliasName += FieldAliases(FieldAliasName).ToString
                    Else
                        FieldAliases.Add(FieldAliasName, 0)
                    End If
                    FieldAliasName = "AS " + FieldAliasName.BoxBracket
                End If

                If Not FldMy.isExpression AndAlso Not FldMy.isAdhoc Then

                    sb.AppendFormat("{0}{1} {2}{3}{4}",
                                    "  ",
                                    _selected.Item(i).AgregateMe,
                                     FieldAliasName,
                                     ",",
                                       Environment.NewLine)
                End If
            Next


            ' After Trim the text ends with the comma of the last column; the pattern [\,]$
            ' replaces only that final comma with a line break and leaves the separating commas in
            ' place.
            SelectClause = Regex.Replace(sb.ToString.Trim, "[\,]$", Environment.NewLine)
            SelectClause = SelectClause.Replace("*,", "COUNT(*) AS LINE_COUNT,")

            Return SelectClause
        End Function

        ''' <summary>
        ''' Collects the distinct Codes of the selected fields and then of the filters, skipping
        ''' expressions and ad hoc fields, into a SortedList. Join clauses are therefore emitted in
        ''' Code sort order rather than selection order, and each Code contributes once even if it
        ''' is both selected and filtered.
        ''' </summary>
        Public Function BuildFROM() As String
            FromClause = String.Empty
            Dim schema As String

            Dim fDic As New SortedList(Of String, Field)

            For Each f As Field In _selected
                If Not f.isExpression AndAlso Not f.isAdhoc Then
                    If Not fDic.ContainsKey(f.Code) Then fDic.Add(f.Code, f)
                End If
            Next
            For Each f As Field In _filters
                If Not f.isExpression AndAlso Not f.isAdhoc Then
                    If Not fDic.ContainsKey(f.Code) Then fDic.Add(f.Code, f)
                End If
            Next

            Dim sb As New StringBuilder(" FROM " & Environment.NewLine)
            Dim FromJoined As New List(Of String)
            schema = String.Empty
            ' Each field's MyJoinClause receives the family of the field emitted just before it
            ' (empty for the first) and the same FromJoined list on every call, so whatever
            ' earlier calls record there is visible to later ones. Changing the order of this loop
            ' changes the generated FROM text.
            For i As Integer = 0 To fDic.Count - 1
                sb.Append(fDic.Values(i).MyJoinClause(schema, FromJoined))
                schema = fDic.Values(i).MyFamily
            Next
            FromClause = sb.ToString
            Return FromClause
        End Function

        ''' <summary>
        ''' Turns the filters into one boolean expression. Filters are sorted by Code and then by
        ''' _forcedAND (False first). Each run of consecutive filters with the same ToString is
        ''' OR-ed inside one bracket, and each new run is opened with ') AND ('. A _forcedAND filter
        ''' always opens a new AND bracket, while a _forcedOR filter opens an ') OR (' bracket
        ''' instead.
        ''' </summary>
        Public Function BuildWhere() As String
            WhereClause = String.Empty

            Dim sb As New StringBuilder
            Dim clause As String
            Dim prevFilterStr As String = String.Empty

            Dim whereFilters = (From f As Field In _filters Where Not f.isExpression AndAlso Not f.isAdhoc Order By f.Code, f._forcedAND).ToList

            ' Trace with clause x from a filter whose ToString is A, clause y from another A, and
            ' clause z from a B. x starts the text, y has the same ToString and is appended as OR
            ' y, and z opens ') AND ( z'. The wrapping after the loop then yields WHERE ( x OR y )
            ' AND ( z ).
            For i As Integer = 0 To whereFilters.Count - 1
                clause = whereFilters.Item(i).MyWhereClause()
                If Not String.IsNullOrEmpty(clause) Then
                    If whereFilters.Item(i)._forcedOR Then
                        If i = 0 Then
                            sb.Append("  " + clause + Environment.NewLine)
                        Else
                            ' Closing the previous bracket before opening an OR bracket keeps the
                            ' parentheses balanced: each ')' written here pairs with the '(' of
                            ' the bracket before it.
                            sb.Append("  " + ")" + Environment.NewLine + "  " + "OR (" + Environment.NewLine + "  " + clause + Environment.NewLine)
                        End If
                        'reset the base for AND-ed conditions
                        prevFilterStr = whereFilters.Item(i).ToString
                    ElseIf prevFilterStr <> whereFilters.Item(i).ToString OrElse whereFilters.Item(i)._forcedAND Then
                        'start of AND-ed conditions
                        If i = 0 Then
                            sb.Append("  " + clause + Environment.NewLine)
                        Else
                            ' Same pairing as the OR branch: the ')' closes the run in progress
                            ' and 'AND (' opens the run that starts with this clause.
                            sb.Append("  " + ")" + Environment.NewLine + "  " + "AND (" + Environment.NewLine + "  " + clause + Environment.NewLine)
                        End If
                        prevFilterStr = whereFilters.Item(i).ToString
                    Else
                        ' Same ToString as the run in progress and no forced AND, so the clause
                        ' joins the current bracket with OR: several values for one field widen
                        ' the match instead of narrowing it.
                        sb.Append("  " + " OR " + clause + Environment.NewLine)
                    End If
                End If
            Next

            ' No filter produced any text, so no WHERE keyword is emitted and WhereClause stays
            ' empty.
            If sb.Length = 0 OrElse sb.ToString.Trim.Length = 0 Then Return String.Empty

            ' The ' (' inserted here opens the first bracket, which the loop never opens itself,
            ' and the ')' appended next closes the last one.
            sb.Insert(0, " WHERE " & Environment.NewLine & " (" & Environment.NewLine)
            sb.Append(")" & Environment.NewLine)
            WhereClause = sb.ToString
            Return WhereClause
        End Function

        ''' <summary>
        ''' Groups by every plain selected field, through FormatMe, when DoGrouping reports that
        ''' grouping applies. Fields with an aggregate or an empty MyCode are left out, as are
        ''' expressions and ad hoc fields. If no field qualifies, the clause is empty even though
        ''' grouping was requested.
        ''' </summary>
        Private Function BuildGROUPBY() As String
            GroupByClause = String.Empty

            If Not DoGrouping() Then Return String.Empty

            Dim sb As New StringBuilder

            For i As Integer = 0 To _selected.Count - 1

                If Not _selected.Item(i).isExpression AndAlso Not _selected.Item(i).isAdhoc Then
                    If String.IsNullOrEmpty(_selected.Item(i).Agregate) AndAlso Not String.IsNullOrEmpty(_selected.Item(i).MyCode) Then
                        sb.Append("  " + _selected.Item(i).FormatMe + "," + Environment.NewLine)
                    End If
                End If

            Next

            If sb.Length = 0 Then Return String.Empty

            sb.Insert(0, " GROUP BY  " & Environment.NewLine)
            GroupByClause = sb.ToString
            ' Same trailing-comma handling as BuildSELECT: trimming makes the last comma the final
            ' character, and it is replaced by a line break.
            GroupByClause = Regex.Replace(GroupByClause.Trim, "[\,]$", Environment.NewLine)
            Return GroupByClause
        End Function

        ''' <summary>
        ''' OrderBy encodes both position and direction. Fields with 0 are left out, the rest are
        ''' sorted by absolute value, and a positive value sorts ascending while a negative one
        ''' sorts descending. For OrderBy values -1, 2 and 0 the clause is the first field DESC,
        ''' then the second field ASC, and the third field is not used.
        ''' </summary>
        Private Function BuildORDERBY() As String
            OrderByClause = String.Empty

            Dim sb As New StringBuilder
            Dim DrilledFields = (From fld In _selected Where fld.OrderBy <> 0 Order By Math.Abs(fld.OrderBy)).ToList

            For Each fld As Field In DrilledFields

                If Not fld.isExpression AndAlso Not fld.isAdhoc Then
                    If fld.OrderBy > 0 Then
                        sb.AppendFormat("{0}{1} ASC,{2}", "  ", fld.FormatMe, Environment.NewLine)
                    Else
                        sb.AppendFormat("{0}{1} DESC,{2}", "  ", fld.FormatMe, Environment.NewLine)
                    End If
                End If
            Next

            If sb.Length = 0 Then Return String.Empty

            sb.Insert(0, "ORDER BY  " & Environment.NewLine)
            OrderByClause = sb.ToString
            OrderByClause = Regex.Replace(OrderByClause.Trim, "[\,]$", Environment.NewLine)
            Return OrderByClause
        End Function

        ''' <summary>
        ''' Produces the executable text for one database and ledger. XXX in the SQL is replaced by
        ''' the DBCode argument, else _XL_DTB, else the current context database code. LLL is
        ''' replaced by the LedgerCode argument, else _XL_LDG, else the current ledger.
        ''' String.Replace changes every occurrence, including ones inside literals or longer names.
        ''' </summary>
        Public Function BuildSQL(Optional ByVal DBCode As String = "", Optional ByVal LedgerCode As String = "") As String

            Dim _result As String = GetMySQLText(True)
            If String.IsNullOrEmpty(DBCode) Then
                If String.IsNullOrEmpty(_XL_DTB) Then
                    _result = _result.Replace("XXX", velvatixContext.CurrentBECode)
                Else
                    _result = _result.Replace("XXX", _XL_DTB)
                End If
            Else
                _result = _result.Replace("XXX", DBCode)
            End If

            If String.IsNullOrEmpty(LedgerCode) Then

                If String.IsNullOrEmpty(_XL_LDG) Then
                    ' Every A in the ledger code becomes L before substitution, so a ledger code
                    ' A1 appears as L1 in the SQL; all three branches apply the same conversion.
                    _result = _result.Replace("LLL", velvatixContext.CurrentLDG.Replace("A", "L"))
                Else
                    _result = _result.Replace("LLL", _XL_LDG.Replace("A", "L"))
                End If
            Else
                _result = _result.Replace("LLL", LedgerCode.Replace("A", "L"))
            End If

            ' In debug mode the entity codes and the final SQL are written to the text log. Any
            ' logging failure is ignored, so it cannot stop the query.
            If velvatixContext.DebugMode Then
                Try

                    TextLogger.Log("Building sql statement against entity {0}/{1}. _XL_DTB={2}", DBCode, LedgerCode, _XL_DTB)
                    TextLogger.Log(_result)
                    TextLogger.Flush()

                Catch ex As Exception

                End Try
            End If
            Return _result
        End Function

        ''' <summary>
        ''' Returns an empty string when IsValidForSQL is False. Stored SQLText takes priority over
        ''' generated SQL and is returned unchanged, placeholders included. Because QDChanged
        ''' defaults to True, every call without arguments rebuilds all five clauses; only an
        ''' explicit False with a non-empty cache reuses _cachedSQLText.
        ''' </summary>
        Public Function GetMySQLText(Optional ByVal QDChanged As Boolean = True) As String
            Dim _result As String = String.Empty

            If IsValidForSQL Then
                If Not String.IsNullOrEmpty(_SQLText) Then
                    _result = _SQLText
                    Return _result
                End If

                ' The five Build* calls must run before the Format below, because it reads the
                ' clause fields they assign, not their return values.
                If String.IsNullOrEmpty(_cachedSQLText) OrElse QDChanged Then
                    BuildSELECT()
                    BuildFROM()
                    BuildWhere()
                    BuildGROUPBY()
                    BuildORDERBY()

                    _result = String.Format("{0} {1} {2} {3} {4}", SelectClause,
                                                                   FromClause,
                                                                   WhereClause,
                                                                   GroupByClause,
                                                                   OrderByClause)
                    _cachedSQLText = _result
                Else
                    _result = _cachedSQLText
                End If
            End If

            Return _result
        End Function

        ''' <summary>
        ''' Grouping applies when _doGrouping is set or any selected field has an aggregate. Fields
        ''' whose lookup type matches txt, txtu or image cannot be part of a grouped query, so that
        ''' combination stops with a business rule instead of returning a result.
        ''' </summary>
        Private Function DoGrouping() As Boolean
            Dim countMemo As Integer = (From f In Selected Where f.LookUp.MatchesRegExp("txt|txtu|image", True) Select f).ToList.Count
            Dim countAggregates As Integer = (From f In Selected Where Not String.IsNullOrEmpty(f.Agregate) Select f).ToList.Count()
            If countMemo > 0 AndAlso (_doGrouping OrElse countAggregates > 0) Then
                ExceptionThower.BusinessRuleStop("Aggregate Query cannot contains text/image fields")
                Return False
            End If
            Return (_doGrouping OrElse countAggregates > 0)
        End Function

        ''' <summary>
        ''' Picks the selected fields that can become drill-down filters. Expressions, aggregated
        ''' fields and fields with a substring setting never qualify. A field whose code belongs to
        ''' the schema returned by SchemaId qualifies directly, and a field from another family is
        ''' checked against the join definition of its family.
        ''' </summary>
        Private Function GetDrivenFields() As List(Of Field)
            Dim result As New List(Of Field)

            Dim SchemaFieldCodes = (From f As Field In Selected Where f.Code.Family = SchemaId() Select f.Code).ToList
            Dim JoinedFieldCodes = (From f As Field In Selected Where f.Code.Family <> SchemaId() Select f.Code).ToList
            Dim SchemaCode As String = Me.SchemaId

            For Each fld In Selected
                ' include hard columns that comming from schema
                If fld.isExpression OrElse Not String.IsNullOrEmpty(fld.Agregate) OrElse _
                             (fld.SubFieldLen <> 0 OrElse fld.SubFieldStart <> 0) Then

                ElseIf SchemaFieldCodes.Contains(fld.Code) Then
                    result.Add(fld)
                ElseIf JoinedFieldCodes.Contains(fld.Code) Then
                    Dim DrivenRequiresAction As Boolean = True
                    ' Takes the first two segments of the code, split on backslash, comma or
                    ' slash; for a code GL\ACCT\NAME the family key is GL\ACCT.
                    Dim DrivenfieldFamily As String = Regex.Match(fld.Code, "[^\\,\/]+[\\,\/]{1}[^\\,\/]+").Value.Trim
                    If Joins.GetJoins.ContainsKey(DrivenfieldFamily) Then
                        Dim DrivenFieldDef As String = Joins.GetJoins.Value(DrivenfieldFamily)
                        ' Finds each occurrence of the schema code followed by any one character
                        ' and the text up to the next '='. A match such as 'GL.ACCT_CODE ' is
                        ' trimmed, and its dot is replaced by a backslash or by a slash before the
                        ' result is looked up among the selected schema codes.
                        Dim joinMatches = Regex.Matches(DrivenFieldDef, SchemaCode + ".[^\=]+")
                        ' The flag is reassigned for every match, so its final value comes from
                        ' the last match alone, and the joined field is added only when the flag
                        ' ends False. If the family has no join definition, or the definition has
                        ' no match, the flag stays True and the field is not added.
                        For Each mch In joinMatches
                            If DrivenRequiresAction AndAlso (SchemaFieldCodes.Contains((mch.ToString.Trim.Replace(".", "\"))) OrElse _
                                                             SchemaFieldCodes.Contains((mch.ToString.Trim.Replace(".", "/")))) Then
                                DrivenRequiresAction = True
                            Else
                                DrivenRequiresAction = False
                            End If
                        Next
                    End If
                    If Not DrivenRequiresAction Then
                        result.Add(fld)
                    End If

                End If
            Next

            Return result

        End Function

        ''' <summary>
        ''' Builds a copy with a new GUID code for drilling into one result row; dic maps field
        ''' codes to that row's values. For each driven field found in dic, the filters with the
        ''' same MyCode are replaced by a drill-down filter whose FilterFrom is the row value. The
        ''' copy is narrowed to that row and keeps its other filters, and it is marked old at the
        ''' end.
        ''' </summary>
        Public Function GetDrillDownQD(ByVal dic As Dictionary(Of String, String)) As QD

            Dim _bkqd = Clone()
            _bkqd._qdId = Guid.NewGuid().ToString

            Dim ldFields As List(Of Field) = _bkqd.GetDrivenFields
            'now check if we have filter on these fields. if Yes: remove them from filters list then add them to dic
            For Each f As Field In ldFields
                If dic.ContainsKey(f.MyCode) Then
                    f.FilterFrom = dic.Item(f.MyCode)
                    Dim RemoveList As New List(Of Field)
                    For Each _ck As Field In _bkqd.Filters
                        If _ck.MyCode = f.MyCode Then RemoveList.Add(_ck)
                    Next
                    For Each _rem As Field In RemoveList
                        _bkqd.Filters.Remove(_rem)
                    Next

                    _bkqd.Filters.AddField(f.CloneDrillDownFilter)
                End If
            Next

            ' The copy's description lists its filters as code:from..to, with a trailing '..' cut
            ' when FilterTo is empty, so a filter CUR from USD with no upper bound reads CUR:USD.
            ' Distinct drops repeated entries before they are joined with commas.
            Dim drildownStr() As String = (From ff As Field In _bkqd.Filters
                                           Select Regex.Replace(String.Format("{0}:{1}..{2}", ff.MyCode.Trim, ff.FilterFrom.Trim, ff.FilterTo.Trim), "\.\.$", String.Empty)).Distinct.ToArray
            _bkqd.Descriptn = String.Join(",", drildownStr)
            _bkqd.IamOld()
            Return _bkqd

        End Function

        ''' <summary>
        ''' Adds the client-side columns for selected expression fields, which BuildSELECT left out
        ''' of the SQL. Expressions starting with '=' are formulas evaluated row by row through
        ''' Evaluator, and any other expression becomes an ADO.NET DataColumn expression column.
        ''' Each new column is moved to the position of its field in Selected.
        ''' </summary>
        Public Sub AddFormularColumns(ByRef _Table As DataTable)
            If _Table Is Nothing Then Exit Sub
            Dim _tmpListOfFormulaColumns As New List(Of DataColumn)
            Dim ColumnNames As List(Of String) = New List(Of String)
            Dim newcol As System.Data.DataColumn
            Dim col As Field
            Dim radTcolumn As System.Data.DataColumn

            For Each col In Selected
                ColumnNames.Add(col.MyCode)
                If col.isExpression Then
                    TextLogger.Debug("Adding evaluation column {0}.Expression :{1}. Type: {2}", col.MyCode, col.Expression, col.LookUp)
                    If col.Expression.StartsWith("=") Then
                        Try

                            ' The lookup type picks the column type: N gives Decimal, SD gives
                            ' DateTime, and anything else gives String. The formula without its
                            ' leading '=' is kept in the column's extended properties for the
                            ' evaluation pass below.
                            Select Case col.LookUp
                                Case ("N")
                                    newcol = New System.Data.DataColumn(col.MyCode, GetType(Decimal))
                                Case ("SD")
                                    newcol = New System.Data.DataColumn(col.MyCode, GetType(DateTime))
                                Case Else
                                    newcol = New System.Data.DataColumn(col.MyCode, GetType(String))
                            End Select

                            newcol.ReadOnly = False
                            newcol.ExtendedProperties.Item("formula") = col.Expression.TrimStart("="c)

                            _Table.Columns.Add(newcol)
                            newcol.SetOrdinal(Selected.IndexOf(col))
                            _tmpListOfFormulaColumns.Add(newcol)


                        Catch ex As Exception
                            TextLogger.Log(ex)
                        End Try
                    Else
                        Try

                            ' A non-formula expression is handed to DataColumn as is; only N gives
                            ' a Decimal column, and every other type gives String.
                            If col.LookUp = "N" Then
                                newcol = New System.Data.DataColumn(col.MyCode, GetType(Decimal), col.Expression)
                            Else
                                newcol = New System.Data.DataColumn(col.MyCode, GetType(String), col.Expression)
                            End If
                            _Table.Columns.Add(newcol)
                            newcol.SetOrdinal(Selected.IndexOf(col))
                        Catch ex As Exception
                            ' When ADO.NET rejects the expression, any column with the same name
                            ' (compared case-insensitively) is removed and replaced by a String
                            ' column. The error message is written into the first row only,
                            ' because the loop exits after one row, and the other rows stay empty.
                            Dim ColumnToReplace As System.Data.DataColumn = Nothing
                            'maybe column is found
                            For Each radTcolumn In _Table.Columns
                                If radTcolumn.ColumnName.ToUpper = (col.MyCode.ToUpper) Then
                                    ColumnToReplace = radTcolumn
                                    Exit For
                                End If
                            Next
                            If Not ColumnToReplace Is Nothing Then _Table.Columns.Remove(ColumnToReplace)

                            'we add column with name +"computing error"
                            newcol = New System.Data.DataColumn(col.MyCode)
                            newcol.DataType = GetType(System.String)
                            newcol.ReadOnly = False
                            _Table.Columns.Add(newcol)
                            For Each _radTr As DataRow In _Table.Rows
                                _radTr.Item(col.MyCode) = ex.Message
                                Exit For
                            Next

                        End Try
                    End If
                End If
            Next

            ' Second pass, only when formula columns were added. The query object itself, which
            ' implements GetVariable, is registered with the evaluator once. A wrapper of the
            ' current row over the selected column names is registered per row and removed again
            ' before the next row.
            If _tmpListOfFormulaColumns.Count > 0 Then
                TextLogger.Debug("Evaluate formula columns")
                Dim eval As New Evaluator(eParserSyntax.dotNet, False)
                eval.AddEnvironmentFunctions(Me)
                Dim Broke As Boolean = False
                For Each _radTr As DataRow In _Table.Rows
                    Dim _rdw = _radTr.Wrapper(ColumnNames)
                    eval.AddEnvironmentFunctions(_rdw)
                    For Each _rc As DataColumn In _tmpListOfFormulaColumns
                        Try
                            ' Square brackets are stripped from the formula before parsing, so a
                            ' formula written as [AMT]*2 is parsed as AMT*2.
                            Dim _val = _rc.ExtendedProperties("formula").Replace("]", String.Empty).Replace("[", String.Empty)
                            _radTr(_rc.Ordinal) = eval.Parse(_val).value
                        Catch ex As Exception
                            ' A failing formula stores its message in that cell and ends
                            ' evaluation: the inner Exit For skips the row's remaining formula
                            ' columns, and Broke stops all later rows, which keep their empty
                            ' values.
                            _radTr.Item(_rc.Ordinal) = ex.Message
                            Broke = True
                            TextLogger.Log(ex)
                            Exit For
                        End Try
                    Next
                    eval.RemoveEnvironmentFunctions(_rdw)
                    If Broke Then Exit For
                Next
                eval.RemoveEnvironmentFunctions(Me)
            End If

        End Sub

        Public Function DetectAdhocParams() As List(Of String)
            Dim sqlTexxt As String = String.Empty
            If Not String.IsNullOrEmpty(_SQLText) Then
                sqlTexxt = _SQLText
            Else
                sqlTexxt = Joins.GetJoins.Value(AnalQ0)
            End If

            Dim _result As New List(Of String)
            If String.IsNullOrEmpty(sqlTexxt) Then Return _result

            For Each _mch As Match In Regex.Matches(sqlTexxt, "[@]{1}[A-Za-z0-9_]+")
                If Not _result.Contains(_mch.Value) Then
                    _result.Add(_mch.Value)
                End If
            Next
            Return _result
        End Function

        ''' <summary>
        ''' Keeps the filter list in step with the @-parameters of the SQL. Script-parameter filters
        ''' whose code is no longer used are marked with _Obsolete and removed, the remaining ones
        ''' get their FilterTo cleared, and each parameter without a filter gets a new one.
        ''' </summary>
        Public Sub InsertAdhocParameters()
            Dim adhocparams As List(Of String) = DetectAdhocParams()
            If adhocparams.Count = 0 Then Exit Sub
            Dim ObsoleteFields As New List(Of Field)
            For Each _filter As Field In Filters
                If _filter.isScriptParameters Then
                    If Not adhocparams.Contains(_filter.Code) Then
                        _filter._filterTo = _Obsolete
                        ObsoleteFields.Add(_filter)
                    Else
                        _filter._filterTo = String.Empty
                    End If
                End If
            Next

            ' Removal happens in a second loop because the filter list cannot be changed while the
            ' For Each above enumerates it.
            For Each _fld As Field In ObsoleteFields
                Filters.Remove(_fld)
            Next

            For Each ap As String In adhocparams
                Dim _ft As String = String.Empty
                ' The parameter name picks the filter type: names matching PERIOD give SP, names
                ' matching _DATE give SD, and all others get an empty type. The PERIOD test comes
                ' first, so a name containing both is typed SP.
                If ap.MatchesRegExp("PERIOD|_PERIOD", True) Then
                    _ft = "SP"
                ElseIf ap.MatchesRegExp("_DATE", True) Then
                    _ft = "SD"
                End If
                If Not Filters.ContainsID(ap) Then Filters.AddField(New Field("", ap, ap, _ft, False).CloneFilter)
            Next

        End Sub

        ''' <summary>
        ''' Both AddFilter overloads store a clone produced by CloneFilter, not the caller's object,
        ''' so later changes to the argument do not reach the list.
        ''' </summary>
        Public Sub AddFilter(ByVal filter As Field)
            _filters.AddField(filter.CloneFilter)
        End Sub

        Public Sub AddFilter(ByVal FilterCode As String,
                             Optional ByVal filterType As String = "",
                             Optional ByVal FValue As String = "",
                             Optional ByVal TValue As String = "")

            Dim fld As New Field(String.Empty, FilterCode, "", filterType, False)
            fld.FilterFrom = FValue
            fld.FilterTo = TValue
            _filters.AddField(fld.CloneFilter)
        End Sub

        ''' <summary>
        ''' Adds a plain selection with empty aggregate, description and lookup type;
        ''' AddSelectedAgregatedField sets the lookup type to N.
        ''' </summary>
        Public Sub AddSelectedField(ByVal FCode As String)
            Dim field As New Field(String.Empty, FCode, "", String.Empty, False)
            AddSelectedField(field)
        End Sub
        Public Sub AddSelectedAgregatedField(ByVal AgregateFunction As String, ByVal FCode As String)
            Dim field As New Field(AgregateFunction, FCode, "", "N", False)
            AddSelectedField(field)
        End Sub

        ''' <summary>
        ''' Unlike AddFilter, this adds the field object itself, not a clone.
        ''' </summary>
        Public Sub AddSelectedField(ByVal selectedField As Field)
            _selected.AddField(selectedField)
        End Sub

        ''' <summary>
        ''' Drops every filter that is neither fixed nor forced-AND. The list is materialized with
        ''' ToList first, so the removals do not disturb the query over Filters.
        ''' </summary>
        Public Sub RemoveNoncriticalFilters()
            Dim RemoveList As List(Of Field) = (From f In Filters
                    Where Not f._IsFixFilter AndAlso Not f._forcedAND
                    Select f).ToList

            For Each _rm As Field In RemoveList
                Filters.Remove(_rm)
            Next

        End Sub

        ''' <summary>
        ''' Nothing means not looked up yet, and AnalQ0's setter resets it so that a source change
        ''' triggers a new lookup. Any non-Nothing result of GetDedicatedConStr, even an empty
        ''' string, is kept for later calls.
        ''' </summary>
        Private _dedicatedConStr As String = Nothing
        Public Function MyDedicatedConStr() As String
            If _dedicatedConStr Is Nothing Then
                _dedicatedConStr = QDAInfo.GetDedicatedConStr(_analQ0)
            End If
            Return _dedicatedConStr
        End Function

        ''' <summary>
        ''' Runs the query. An invalid definition stops with a business rule; otherwise the SQL
        ''' comes from BuildSQL, each @-parameter is replaced by its filter's FilterFromDBValue, and
        ''' the table is decorated and given its formula columns. Returns Nothing when the SQL text
        ''' is empty or blank.
        ''' </summary>
        Public Function Extract(Optional ByVal DBCode As String = "", Optional ByVal LedgerCode As String = "") As DataTable

            If Not IsValidForSQL Then
                ExceptionThower.BusinessRuleStop("Query Designer {0} is not valid for excecution", QdId)
            End If
            Dim _sql As String = String.Empty
            _sql = BuildSQL(DBCode, LedgerCode)

            ' Longer parameter names are replaced first. With @PERIOD and @PERIOD_TO, the text
            ' @PERIOD_TO is substituted whole instead of @PERIOD consuming its prefix and leaving
            ' _TO behind. Each parameter is looked up among the filters by its full text,
            ' including the @.
            For Each ap As String In DetectAdhocParams().OrderByDescending(Function(p) p.Length)
                _sql = _sql.Replace(ap, _filters.getFieldByCode(ap, False).FilterFromDBValue)
            Next

            If String.IsNullOrEmpty(_sql.Trim()) Then Return Nothing
            Try
                Dim _result As DataTable = SQLCommander.Extract(_sql, MyDedicatedConStr(), 0)
                If velvatixContext.DebugMode Then TextLogger.Log(_result)
                DecorateTable(_result)
                AddFormularColumns(_result)
                Return _result
            Catch ex As Exception
                ' Any failure during execution or post-processing is rethrown as a
                ' ValidationException. Its message contains the full SQL after substitution, and
                ' the original exception is kept as the inner exception.
                Throw New ValidationException("can not excecute: " + _sql, ex)

            End Try
        End Function

        ''' <summary>
        ''' Converts every string cell through VNI2UniCode when StrUtilities.ConvertVNI2Unicode is
        ''' on and spcExtensions.UsingUnicode is off. An empty or Nothing table is left alone, and
        ''' an error during conversion is swallowed, leaving the cells converted so far.
        ''' </summary>
        Public Sub DecorateTable(ByRef _Table As DataTable)
            If _Table Is Nothing OrElse _Table.Rows.Count = 0 Then Exit Sub
            Dim _r As DataRow
            Try
                If StrUtilities.ConvertVNI2Unicode AndAlso Not spcExtensions.UsingUnicode Then
                    TextLogger.Debug("Decorating table.convert to unicode")
                    For Each _r In _Table.Rows
                        For i As Integer = 0 To _Table.Columns.Count - 1
                            If TypeOf _r.Item(i) Is String Then
                                _r.Item(i) = (StrUtilities.VNI2UniCode(_r.Item(i).ToString))
                            End If
                        Next
                    Next
                End If
            Catch
            End Try
        End Sub

        ''' <summary>
        ''' The stored layout is compressed text: SaveLayout compresses it before writing, and
        ''' FetchLayout reads it back as stored. This returns it decompressed, as UTF-8 bytes in a
        ''' new stream at position 0, or Nothing when no layout is held.
        ''' </summary>
        Public Function GridLayout() As IO.MemoryStream

            If String.IsNullOrEmpty(_layout) Then Return Nothing

            Dim DecompressedLayout As String = Compressor.Decompress(_layout)
            Dim byteArray() As Byte = System.Text.Encoding.UTF8.GetBytes(DecompressedLayout)
            Return New IO.MemoryStream(byteArray)
        End Function

        ''' <summary>
        ''' Saves only for a query already stored for the current context, and only for a non-empty
        ''' stream. The whole stream is read from position 0 into _layout in plain form, while the
        ''' database receives the compressed text. Disposing the reader also closes the caller's
        ''' stream.
        ''' </summary>
        Public Sub SaveLayout(ByRef LayoutStream As IO.Stream)
            If Not Exists(_qdId) Then Exit Sub
            If LayoutStream.Length = 0 Then Exit Sub
            Dim _sql As String
            Using sr As New IO.StreamReader(LayoutStream)
                sr.BaseStream.Position = 0
                _layout = sr.ReadToEnd()
            End Using

            _sql = UpdateQDLayoutScript(_qdId, Compressor.Compress(_layout))
            SQLCommander.RunInsertUpdate(_sql, "", 0)
        End Sub

        Public Sub FetchLayout()
            If Not Exists(_qdId) Then Exit Sub

            Dim _sql As String
            ' The XElement only joins the string pieces, because its Value concatenates the text
            ' children. SqlLiteral doubles single quotes so each value stays inside its quoted
            ' literal.
            _sql = (New XElement("script", vbLf + "SELECT [LAYOUT] FROM [dbo].[velvatix_QD] WHERE [QD_ID] = '",
                               SqlLiteral(_qdId),
                               "'  AND [DTB] = '",
                               SqlLiteral(velvatixContext.CurrentBECode),
                               "'" + vbLf + " ")).Value
            _layout = SQLCommander.GetScalarString(_sql, "").TrimEnd
        End Sub

        ''' <summary>
        ''' Clears the stored layout in the database without checking Exists, and the in-memory
        ''' _layout keeps its value.
        ''' </summary>
        Public Sub ResetLayout()
            Dim _sql As String
            _sql = UpdateQDLayoutScript(_qdId, String.Empty)
            SQLCommander.RunInsertUpdate(_sql, "", 0)
        End Sub

        ''' <summary>
        ''' Shared by SaveLayout and ResetLayout. The layout text goes into an N-prefixed literal,
        ''' and the row is chosen by code and by the current context database code.
        ''' </summary>
        Private Function UpdateQDLayoutScript(ByVal qdCode As String, ByVal layoutText As String) As String
            Dim _sql As String = (New XElement("script", vbLf + "UPDATE [dbo].[velvatix_QD] SET [LAYOUT] = N'",
                                SqlLiteral(layoutText),
                                "' WHERE [QD_ID] = '",
                                 SqlLiteral(qdCode),
                                "'  AND [DTB] = '",
                                 SqlLiteral(velvatixContext.CurrentBECode),
                                "'" + vbLf + " ")).Value
            Return _sql
        End Function

        ''' <summary>
        ''' Writes the code into ANAL_Q9 of the stored row and returns the result of
        ''' RunInsertUpdate. When the code already equals DefaultRdCode, after trimming both,
        ''' nothing is written and the function returns 0, the default Integer value.
        ''' </summary>
        Public Function SetDefaultRDCode(ByRef RdCode As String) As Integer
            If RdCode.Trim = DefaultRdCode.Trim Then Exit Function

            Dim _sql As String = (New XElement("script",
                               "UPDATE [dbo].[velvatix_QD] SET [ANAL_Q9] = '",
                               SqlLiteral(RdCode),
                               "' WHERE [QD_ID] = '",
                                SqlLiteral(QdId),
                               "'  AND [DTB] = '",
                                SqlLiteral(velvatixContext.CurrentBECode),
                               "'")).Value
            Return SQLCommander.RunInsertUpdate(_sql, "", 0)

        End Function

        ''' <summary>
        ''' Reads ANAL_Q9 straight from the database for this code, keyed by _DTB rather than by the
        ''' current context.
        ''' </summary>
        Public Function GetDefaultRDCode(ByRef RdCode As String) As String
            Dim _sql As String =
                               (New XElement("script",
                               "Select [ANAL_Q9] FROM [dbo].[velvatix_QD] WHERE [QD_ID] = '",
                               SqlLiteral(QdId),
                               "'  AND [DTB] = '",
                                SqlLiteral(_DTB),
                               "'")).Value
            Return SQLCommander.GetScalarString(_sql, "")
        End Function

        ''' <summary>
        ''' Doubles every single quote so that a value can sit between quotes in the hand-built
        ''' scripts; Nothing becomes an empty string.
        ''' </summary>
        Private Shared Function SqlLiteral(ByVal value As String) As String
            If value Is Nothing Then Return String.Empty
            Return value.Replace("'", "''")
        End Function

        Private _qdId As String = String.Empty
        <System.ComponentModel.DataObjectField(True, False)> _
        Public Property QdId() As String
            Get
                CanReadProperty("QdId", True)
                Return _qdId
            End Get
            Set(ByVal value As String)
                ' The code can only be assigned while the object is new. On an old object the
                ' setter returns silently, so giving an existing query a different code goes
                ' through CloneQD or CloneOldQD. Nothing is stored as an empty string.
                If Not IsNew Then
                    Exit Property
                End If
                CanWriteProperty("QdId", True)
                If value Is Nothing Then value = String.Empty
                If Not _qdId.Equals(value) Then
                    _qdId = value
                    PropertyHasChanged("QdId")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Read-only view of Descriptn passed through the ToUnicode extension; Descriptn itself
        ''' keeps the stored text, which rules and persistence use.
        ''' </summary>
        Public ReadOnly Property Description As String
            Get
                Return Me._descriptn.ToUnicode
            End Get
        End Property

        Public Property Descriptn() As String
            Get
                CanReadProperty("Descriptn", True)
                Return _descriptn
            End Get
            Set(ByVal value As String)
                CanWriteProperty("Descriptn", True)
                If value Is Nothing Then value = String.Empty
                If Not _descriptn.Equals(value) Then
                    _descriptn = value
                    PropertyHasChanged("Descriptn")
                End If
            End Set
        End Property

        Private _owner As String = String.Empty
        Public Property Owner() As String
            Get
                CanReadProperty("Owner", True)
                Return _owner
            End Get
            Set(ByVal value As String)
                CanWriteProperty("Owner", True)
                If value Is Nothing Then value = String.Empty
                If Not _owner.Equals(value) Then
                    _owner = value
                    PropertyHasChanged("Owner")
                End If
            End Set
        End Property

        Private _dag As String = String.Empty
        Public Property DAG() As String
            Get
                CanReadProperty("DAG", True)
                Return _dag
            End Get
            Set(ByVal value As String)
                CanWriteProperty("DAG", True)
                If value Is Nothing Then value = String.Empty
                If Not _dag.Equals(value) Then
                    _dag = value
                    PropertyHasChanged("DAG")
                End If
            End Set
        End Property

        Private _share As Boolean = False
        Public Property Share() As Boolean
            Get
                CanReadProperty("Share", True)
                Return _share
            End Get
            Set(ByVal value As Boolean)
                CanWriteProperty("Share", True)
                If Not _share.Equals(value) Then
                    _share = value
                    PropertyHasChanged("Share")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Holds the compressed text as stored in the LAYOUT column. Unlike most properties here,
        ''' its accessors skip the Csla read and write checks.
        ''' </summary>
        Private _layout As String = String.Empty
        Public Property Layout() As String
            Get
                Return _layout
            End Get
            Set(ByVal value As String)
                If value Is Nothing Then value = String.Empty
                If Not _layout.Equals(value) Then
                    _layout = value
                    PropertyHasChanged("Layout")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Backing fields for the ANAL_Q0 to ANAL_Q9 columns. _analQ0 is the source returned by
        ''' SchemaId and used by validation, join lookups and selection lookups, and _analQ9 is
        ''' exposed as DefaultRdCode.
        ''' </summary>
        Private _analQ0 As String = String.Empty
        Private _analQ9 As String = String.Empty
        Private _analQ8 As String = String.Empty
        Private _analQ7 As String = String.Empty
        Private _analQ6 As String = String.Empty
        Private _analQ5 As String = String.Empty
        Private _analQ4 As String = String.Empty
        Private _analQ3 As String = String.Empty
        Private _analQ2 As String = String.Empty
        Private _analQ1 As String = String.Empty

        Public Function SchemaId() As String
            Return _analQ0
        End Function

        Public Property AnalQ0() As String
            Get
                CanReadProperty("AnalQ0", True)
                Return _analQ0
            End Get
            Set(ByVal value As String)
                CanWriteProperty("AnalQ0", True)
                If value Is Nothing Then value = String.Empty
                If Not _analQ0.Equals(value) Then
                    _analQ0 = value
                    ' A new source clears the cached connection string, so MyDedicatedConStr looks
                    ' it up again.
                    _dedicatedConStr = Nothing
                    PropertyHasChanged("AnalQ0")
                End If
            End Set
        End Property

        Public Property DefaultRdCode() As String
            Get
                Return _analQ9
            End Get
            Set(ByVal value As String)
                If value Is Nothing Then value = String.Empty
                If Not _analQ9.Equals(value) Then
                    _analQ9 = value
                    PropertyHasChanged("DefaultRdCode")
                End If
            End Set
        End Property

        Public Property AnalQ8() As String
            Get
                CanReadProperty("AnalQ8", True)
                Return _analQ8
            End Get
            Set(ByVal value As String)
                CanWriteProperty("AnalQ8", True)
                If value Is Nothing Then value = String.Empty
                If Not _analQ8.Equals(value) Then
                    _analQ8 = value
                    PropertyHasChanged("AnalQ8")
                End If
            End Set
        End Property

        Public Property AnalQ7() As String
            Get
                CanReadProperty("AnalQ7", True)
                Return _analQ7
            End Get
            Set(ByVal value As String)
                CanWriteProperty("AnalQ7", True)
                If value Is Nothing Then value = String.Empty
                If Not _analQ7.Equals(value) Then
                    _analQ7 = value
                    PropertyHasChanged("AnalQ7")
                End If
            End Set
        End Property

        Public Property AnalQ6() As String
            Get
                CanReadProperty("AnalQ6", True)
                Return _analQ6
            End Get
            Set(ByVal value As String)
                CanWriteProperty("AnalQ6", True)
                If value Is Nothing Then value = String.Empty
                If Not _analQ6.Equals(value) Then
                    _analQ6 = value
                    PropertyHasChanged("AnalQ6")
                End If
            End Set
        End Property

        Public Property AnalQ5() As String
            Get
                CanReadProperty("AnalQ5", True)
                Return _analQ5
            End Get
            Set(ByVal value As String)
                CanWriteProperty("AnalQ5", True)
                If value Is Nothing Then value = String.Empty
                If Not _analQ5.Equals(value) Then
                    _analQ5 = value
                    PropertyHasChanged("AnalQ5")
                End If
            End Set
        End Property

        Public Property AnalQ4() As String
            Get
                CanReadProperty("AnalQ4", True)
                Return _analQ4
            End Get
            Set(ByVal value As String)
                CanWriteProperty("AnalQ4", True)
                If value Is Nothing Then value = String.Empty
                If Not _analQ4.Equals(value) Then
                    _analQ4 = value
                    PropertyHasChanged("AnalQ4")
                End If
            End Set
        End Property

        Public Property AnalQ3() As String
            Get
                CanReadProperty("AnalQ3", True)
                Return _analQ3
            End Get
            Set(ByVal value As String)
                CanWriteProperty("AnalQ3", True)
                If value Is Nothing Then value = String.Empty
                If Not _analQ3.Equals(value) Then
                    _analQ3 = value
                    PropertyHasChanged("AnalQ3")
                End If
            End Set
        End Property

        Public Property AnalQ2() As String
            Get
                CanReadProperty("AnalQ2", True)
                Return _analQ2
            End Get
            Set(ByVal value As String)
                CanWriteProperty("AnalQ2", True)
                If value Is Nothing Then value = String.Empty
                If Not _analQ2.Equals(value) Then
                    _analQ2 = value
                    PropertyHasChanged("AnalQ2")
                End If
            End Set
        End Property

        Public Property AnalQ1() As String
            Get
                CanReadProperty("AnalQ1", True)
                Return _analQ1
            End Get
            Set(ByVal value As String)
                CanWriteProperty("AnalQ1", True)
                If value Is Nothing Then value = String.Empty
                If Not _analQ1.Equals(value) Then
                    _analQ1 = value
                    PropertyHasChanged("AnalQ1")
                End If
            End Set
        End Property

        ''' <summary>
        ''' The two lists are created with 0 and 100, the same numbers FetchChildren writes into
        ''' _FieldID_Start_No after a fetch. PackingDataIntoHeader and GetQD match header rows back
        ''' to fields by FieldID.
        ''' </summary>
        Private _selected As QDFields = QDFields.NewQDFields(0)
        Public ReadOnly Property Selected() As QDFields
            Get
                Return _selected
            End Get
        End Property
        Private _filters As QDFields = QDFields.NewQDFields(100)
        Public ReadOnly Property Filters() As QDFields
            Get
                Return _filters
            End Get
        End Property

        ''' <summary>
        ''' When non-empty, this text replaces generated SQL entirely: IsValidForSQL ignores
        ''' Selected, GetMySQLText returns the text unchanged, and DetectAdhocParams scans it for
        ''' @-parameters.
        ''' </summary>
        Private _SQLText As String = String.Empty
        Public Property SQLText() As String
            Get
                CanReadProperty("SQLText", True)
                Return _SQLText
            End Get
            Set(ByVal value As String)
                CanWriteProperty("SQLText", True)
                If value Is Nothing Then value = String.Empty
                If Not _SQLText.Equals(value) Then
                    _SQLText = value
                    PropertyHasChanged("SQLText")
                End If
            End Set
        End Property


        Private _HeaderText As String = String.Empty
        Public Property HeaderText() As String
            Get
                Return _HeaderText
            End Get
            Set(ByVal value As String)
                CanWriteProperty("HeaderText", True)
                If value Is Nothing Then value = String.Empty
                If Not _HeaderText.Equals(value) Then
                    _HeaderText = value
                    PropertyHasChanged("HeaderText")
                End If
            End Set
        End Property
        Private _FooterText As String = String.Empty
        Public Property FooterText() As String
            Get
                Return _FooterText
            End Get
            Set(ByVal value As String)
                CanWriteProperty("FooterText", True)
                If value Is Nothing Then value = String.Empty
                If Not _FooterText.Equals(value) Then
                    _FooterText = value
                    PropertyHasChanged("FooterText")
                End If
            End Set
        End Property

        ' this property is un willingly overrided by equal base property to perform this validation rules
        ' property will detemine is broken rules are failed
        Public Overloads Overrides ReadOnly Property IsValid() As Boolean
            Get
                ' Combines the object's own rules with both child lists, so a broken filter or
                ' selection makes the whole query invalid and unsavable; IsDirty below combines
                ' changes the same way.
                Return (MyBase.IsValid AndAlso
                        _filters.IsValid AndAlso
                        _selected.IsValid)
            End Get
        End Property

        Public Overloads Overrides ReadOnly Property IsDirty() As Boolean
            Get
                Return (MyBase.IsDirty OrElse
                        _filters.IsDirty OrElse
                        _selected.IsDirty)
            End Get
        End Property

        ''' <summary>
        ''' Csla uses the returned code as the object's identity value.
        ''' </summary>
        Protected Overrides Function GetIdValue() As Object
            Return _qdId
        End Function

        ''' <summary>
        ''' Target is late bound. The rule only applies when there is no stored SQL: an empty AnalQ0
        ''' is broken with a localized message, and otherwise TableInfoList.ContainsCode decides
        ''' whether the source is known. When SQLText is set, the rule always passes.
        ''' </summary>
        Private Shared Function AnalQ0Validator(ByVal Target As Object, ByVal arg As RuleArgs) As Boolean

            If String.IsNullOrEmpty(Target.SQLText) Then
                'We have not selected a general ledger. 
                If String.IsNullOrEmpty(Target.analQ0) Then
                    arg.Description = ResStr("You have not selected the source of querying data")
                    Return False
                End If
                'check that the source we are building against is valid
                Return TableInfoList.ContainsCode(Target, arg)
            End If
            Return True
        End Function

        Private Sub AddSharedCommonRules()
            ValidationRules.AddRule(AddressOf CommonRules.StringRequired, "QdId")
            ValidationRules.AddRule(AddressOf CommonRules.StringRequired, "Descriptn")
            ValidationRules.AddRule(AddressOf AnalQ0Validator, "AnalQ0")
            ' Registers AnalQ0 as dependent on SQLText, so a change to SQLText re-runs the AnalQ0
            ' rule, whose outcome depends on whether SQL text is present.
            ValidationRules.AddDependantProperty("SQLText", "AnalQ0")
        End Sub

        Protected Overrides Sub AddBusinessRules()
            AddSharedCommonRules()

            MyBase.AddBusinessRules()
        End Sub

        'Add authorization rules.
        Protected Overrides Sub AddAuthorizationRules()

        End Sub

        ''' <summary>
        ''' True only for the built-in super-user code; NewQD uses the same comparison to guard SQL
        ''' import, and DeleteQD uses it to guard deletion.
        ''' </summary>
        Public Shared Function CanWriteSQL() As Boolean
            Return (velvatixContext.CurrentUserCode() = "VELVATIX")
        End Function

        ''' <summary>
        ''' Shorter variant of GetBrokenRuleMessage: the Csla collection's text and the filters'
        ''' messages separated by a space, without the empty-selection check.
        ''' </summary>
        Public Function BrokenRules() As String
            Return Me.BrokenRulesCollection.ToString + " " + Filters.GetBrokenRuleMessage
        End Function

        ' Protected constructor to force the use of the factory methods
        Protected Sub New()
            ' Every instance, including those made by Create, Fetch, Delete or BlankQD, starts
            ' with the current context database code and the current user as owner. The rules are
            ' checked at once, so a new object reports missing values.
            _DTB = velvatixContext.CurrentBECode
            _owner = velvatixContext.CurrentUserCode
            Me.ValidationRules.CheckRules()
        End Sub


        ''' <summary>
        ''' Creates the object directly, without the data portal, so DataPortal_Create does not run.
        ''' The code is written to the field, bypassing the QdId setter.
        ''' </summary>
        Public Shared Function BlankQD(Optional ByVal qdId As String = "") As QD
            Dim result As New QD
            result._qdId = qdId
            Return result
        End Function

        ''' <summary>
        ''' NewQD and SysNewQD both go through the data portal, and DataPortal_Create is marked
        ''' RunLocal, so creation runs in the client process.
        ''' </summary>
        Public Shared Function NewQD(ByVal qdId As String) As QD
            Return Csla.DataPortal.Create(Of QD)(New Criteria(qdId))
        End Function

        Public Shared Function SysNewQD(ByVal qdId As String) As QD
            Return Csla.DataPortal.Create(Of QD)(New Criteria(qdId))
        End Function
        Public Shared Function NewBO(ByVal ID As String) As QD
            Return NewQD(ID)
        End Function

        ''' <summary>
        ''' Loads a stored query for the current context after checking that the code is non-empty
        ''' and exists. It then normalizes DISTINCT aggregates and restores the filter values, flags
        ''' and ordering that Save packed into HeaderText.
        ''' </summary>
        Public Shared Function GetQD(ByVal qdId As String) As QD

            If String.IsNullOrEmpty(qdId) Then
                ExceptionThower.BusinessRuleStop("Query Code is empty")
            End If
            If Not QD.Exists(qdId) Then
                ExceptionThower.BusinessRuleStop("Query {0} doesn't exists", qdId)
            End If

            Dim _result As QD = Csla.DataPortal.Fetch(Of QD)(New Criteria(qdId))

            'Fix aggregate selection which can't be Drillable.
            'aggregates could be modified in UI by Xl extension which throws a .net exception
            For Each sf In _result.Selected
                ' An aggregate starting with DISTINCT A, DISTINCT C or DISTINCT S is reset to the
                ' full DISTINCT AVG, COUNT or SUM form; for example, any value beginning 'DISTINCT
                ' S' becomes DISTINCT SUM.
                If sf.Agregate.StartsWith("DISTINCT A") Then
                    sf.Agregate = "DISTINCT AVG"
                ElseIf sf.Agregate.StartsWith("DISTINCT C") Then
                    sf.Agregate = "DISTINCT COUNT"
                ElseIf sf.Agregate.StartsWith("DISTINCT S") Then
                    sf.Agregate = "DISTINCT SUM"
                End If
            Next

            ' HeaderText is parsed as the Hdr XML written by PackingDataIntoHeader. Each
            ' Filters/row is matched to the filter with the same FieldID and overwrites that
            ' filter's bounds and flags. Text that is not valid XML is ignored by the empty Catch,
            ' leaving the fetched values.
            If Not String.IsNullOrEmpty(_result._HeaderText) Then
                Try
                    Dim Hdr = XElement.Parse(_result._HeaderText)
                    Dim filtrs = Hdr.Descendants("Filters")
                    Dim ToRestore = (From ele In filtrs.Descendants("row")
                                     Select Id = ele.@Id,
                                     FilterFrom = ele.@FilterFrom,
                                     FilterTo = ele.@FilterTo,
                                     _IsFixFilter = ele.@<_IsFixFilter>,
                                     _forcedAND = ele.@<_forcedAND>).ToList

                    If ToRestore.Count > 0 Then
                        For Each Filter In _result.Filters
                            For Each fvals In ToRestore
                                If Filter.FieldID = fvals.Id.ToInteger Then
                                    Filter._filterFrom = fvals.FilterFrom
                                    Filter._filterTo = fvals.FilterTo
                                    Filter._IsFixFilter = CBool(StrUtilities.DNz(fvals._IsFixFilter, CStr(False)))
                                    Filter._forcedAND = CBool(StrUtilities.DNz(fvals._forcedAND, CStr(False)))
                                    Exit For
                                End If
                            Next
                        Next
                    End If

                    ' OriginalQdId comes from the same header; a missing element leaves
                    ' _originalQdId empty.
                    _result._originalQdId = StrUtilities.DNz(Hdr...<OriginalQdId>.Value, String.Empty)

                Catch ex As Exception
                End Try

            End If

            ' A second pass over the same header reads the OrderBy rows and restores each selected
            ' field's sort position and reversed-sum flag by FieldID. It runs in its own Try, so a
            ' failure in the filter pass above does not skip it.
            If Not String.IsNullOrEmpty(_result._HeaderText) Then
                Try
                    Dim Hdr = XElement.Parse(_result._HeaderText)
                    Dim orderElements = Hdr.Descendants("OrderBy")
                    Dim ToRestore = (From ele In orderElements.Descendants("row")
                                     Select Id = ele.@Id,
                                     OrderBy = ele.@OrderBy,
                                     _reversedSum = ele.@<_reversedSum>).ToList

                    If ToRestore.Count > 0 Then
                        For Each Filter In _result.Selected
                            For Each fvals In ToRestore
                                If Filter.FieldID = fvals.Id.ToInteger Then
                                    Filter.OrderBy = CInt(StrUtilities.Nz(fvals.OrderBy, CStr(0)))
                                    Filter._reversedSum = CBool(StrUtilities.DNz(fvals._reversedSum, CStr(False)))
                                    Exit For
                                End If
                            Next
                        Next
                    End If

                Catch ex As Exception
                End Try

            End If

            Return _result

        End Function

        Public Shared Function GetBO(ByVal ID As String) As QD
            Return GetQD(ID)
        End Function

        ''' <summary>
        ''' Loads the query first, so a missing code stops there. Only its owner or the super-user
        ''' may delete it; anyone else gets a SecurityException before DataPortal.Delete is called.
        ''' </summary>
        Public Shared Sub DeleteQD(ByVal qdId As String)
            Dim TheObjectToDelete = GetQD(qdId)
            If TheObjectToDelete.Owner <> velvatixContext.CurrentUserCode AndAlso
                velvatixContext.CurrentUserCode() <> "VELVATIX" Then

                Throw New System.Security.SecurityException(ResStr("Only the owner of this query or Super User can delete it"))
            End If
            Csla.DataPortal.Delete(New Criteria(qdId))

        End Sub

        ''' <summary>
        ''' Refuses to save an unchanged or invalid object, throwing a localized
        ''' ValidationException. The query list cache is invalidated and HeaderText is rebuilt from
        ''' the current filters and ordering before ApplyEdit and the base Save run.
        ''' </summary>
        Public Overrides Function Save() As QD
            If Not IsDirty Then
                Throw New ValidationException(ResStr("NOTDIRTY"))
            End If
            If Not IsSavable Then
                Throw New ValidationException(String.Format(ResStr("INVALID"), ResStr(STR_QD)))
            End If
            QDInfoList.InvalidateCache()
            PackingDataIntoHeader()
            ApplyEdit()
            Return MyBase.Save()
        End Function

        Private Sub PackingDataIntoHeader()
            Try

                ' A filter is packed when its trimmed FilterFrom or FilterTo is longer than 30
                ' characters, or when it is fixed or forced-AND. A filter with a 45-character
                ' FilterFrom gets a row, while one with short values and no flags does not.
                Dim FilteredRow = (From ToRestore In Filters
                 Where Len(ToRestore.FilterFrom.Trim) > 30 OrElse Len(ToRestore.FilterTo.Trim) > 30 OrElse ToRestore._IsFixFilter OrElse ToRestore._forcedAND).ToList

                Dim HDR As New XElement("Hdr", New XElement("OriginalQdId", _originalQdId))
                If FilteredRow.Count > 0 Then
                    HDR.InsertUpdate(<Filters>
                                         <%= From fl In FilteredRow
                                             Select <row Id=<%= fl.FieldID %>
                                                        FilterFrom=<%= fl.FilterFrom %>
                                                        FilterTo=<%= fl.FilterTo %>
                                                        _IsFixFilter=<%= fl._IsFixFilter %>
                                                        _forcedAND=<%= fl._forcedAND %>/> %>
                                     </Filters>)
                End If
                ' Every selected field gets an OrderBy row, including fields whose OrderBy is 0.
                HDR.InsertUpdate(<OrderBy>
                                     <%= From fl In Selected
                                         Select <row Id=<%= fl.FieldID %>
                                                    OrderBy=<%= fl.OrderBy %>
                                                    _reversedSum=<%= fl._reversedSum %>/> %>
                                 </OrderBy>)
                ' Assigning through the property marks the object dirty. Errors are only logged,
                ' so a failed packing leaves the previous HeaderText in place and the save
                ' continues.
                HeaderText = HDR.ToString

            Catch ex As Exception
                TextLogger.Log(ex)
            End Try
        End Sub

        ''' <summary>
        ''' Copies the whole object through Csla's Clone and gives the copy the new code while
        ''' keeping it old, so saving it updates the stored row with that code.
        ''' </summary>
        Public Function CloneOldQD(ByVal ClonningCode As String) As QD
            Dim cln As QD = MyBase.Clone
            cln._qdId = ClonningCode
            cln.IamOld()
            Return cln
        End Function

        ''' <summary>
        ''' Copies the object as a new query owned by the current user. The copy and every filter
        ''' and selected field are marked new, so Save inserts them, and the rules are checked
        ''' against the new code.
        ''' </summary>
        Public Function CloneQD(ByVal ClonningCode As String) As QD
            Dim cln As QD = MyBase.Clone
            cln._qdId = ClonningCode
            cln._owner = velvatixContext.CurrentUserCode
            cln.MarkNew()
            For Each fltr In cln.Filters
                fltr.MarkMeAsNew()
            Next
            For Each fld In cln.Selected
                fld.MarkMeAsNew()
            Next
            cln.ValidationRules.CheckRules()
            Return cln
        End Function

        ''' <summary>
        ''' Saves a system copy whose code continues a sequence. The leading non-digit part of the
        ''' current code is the prefix. Among this database's rows whose OWNER ends in SYSTM after
        ''' five characters, the highest of the longest codes with that prefix is passed to
        ''' GuessNextString.
        ''' </summary>
        Public Function SaveQD_As_SYSTM(ByVal pDesc As String) As QD

            Dim SelectedQDID As String = _qdId
            SelectedQDID = Regex.Match(SelectedQDID, "^[^0-9]*").Value
            Dim _sql As String
            Dim nextQdId As String
            Dim BaseQdID As String

            ' The LIKE pattern '_____SYSTM' relies on the OWNER layout written by
            ' AddInsertParameters: five characters of owner followed by the DAG, which this method
            ' sets to SYSTM on the copy.
            _sql = (New XElement("script",
                            vbLf + "SELECT MAX(QD_ID) FROM velvatix_QD WHERE [OWNER] LIKE '_____SYSTM' AND QD_ID LIKE '",
                            SqlLiteral(SelectedQDID),
                            "%' AND DTB = '",
                            SqlLiteral(_DTB),
                            "'",
                            vbLf + "AND len(QD_ID) IN (select max(len(QD_ID)) FROM velvatix_QD WHERE [OWNER] LIKE '_____SYSTM' AND QD_ID LIKE '",
                            SqlLiteral(SelectedQDID),
                            "%' AND DTB = '",
                            SqlLiteral(_DTB),
                            "')",
                            vbLf)).Value
            nextQdId = SQLCommander.GetScalarString(_sql, "")
            If String.IsNullOrEmpty(nextQdId) Then
                ' With no existing system copy, the prefix is padded with zeros to ten characters,
                ' so SALES12 gives prefix SALES and base SALES00000. A prefix that is already ten
                ' characters long leaves no room for digits and stops with a business rule.
                If SelectedQDID.Length = 10 Then ExceptionThower.BusinessRuleStop("Query Designer with ID size = 10 non-numeric characters can't have user query")
                BaseQdID = SelectedQDID.PadRight(10, "0"c)
                nextQdId = StrUtilities.GuessNextString(BaseQdID)
            Else
                nextQdId = StrUtilities.GuessNextString(nextQdId)
            End If

            Dim clonedQD As QD = CloneQD(nextQdId)
            clonedQD._descriptn = pDesc
            clonedQD._dag = "SYSTM"
            clonedQD._originalQdId = _qdId
            clonedQD.ApplyEdit()

            Return clonedQD.Save

        End Function

#Region " Data Access "

        ''' <summary>
        ''' Serializable so that it can travel through the Csla data portal to DataPortal_Create,
        ''' DataPortal_Fetch and DataPortal_Delete.
        ''' </summary>
        <Serializable()> _
        Private Class Criteria
            Public QdId As String
            Public Sub New(ByVal qdId As String)
                Me.QdId = qdId
            End Sub
        End Class

        <Csla.RunLocal()> _
        Private Overloads Sub DataPortal_Create(ByVal criteria As Criteria)

            _qdId = criteria.QdId
            Me.ValidationRules.CheckRules()

        End Sub

        Private Sub DataPortal_Fetch(ByVal criteria As Criteria)

            Using cn As New SqlConnection(Database.LanletecConnection)
                cn.Open()
                Me.ExecuteFetch(cn, criteria)
            End Using

        End Sub

        ''' <summary>
        ''' The stored procedure returns three result sets in a fixed order: the query row, then the
        ''' selected fields, then the filters. The row is read and the rules are checked before the
        ''' children are loaded.
        ''' </summary>
        Private Sub ExecuteFetch(ByVal cn As SqlConnection, ByVal criteria As Criteria)

            Using cm As SqlCommand = cn.CreateCommand

                cm.CommandType = CommandType.StoredProcedure
                cm.CommandText = "velvatix_QD_Select"

                cm.Parameters.AddWithValue("@DTB", _DTB)
                cm.Parameters.AddWithValue("@QD_ID", criteria.QdId)

                Using dr As New SafeDataReader(cm.ExecuteReader)


                    FetchObject(dr)
                    Me.ValidationRules.CheckRules()
                    FetchChildren(dr)

                End Using

            End Using

        End Sub

        Private Sub FetchObject(ByVal dr As Csla.Data.SafeDataReader)
            dr.Read()
            _qdId = dr.GetString("QD_ID").Trim
            _descriptn = dr.GetString("DESCRIPTN").Trim
            Dim own As String = dr.GetString("OWNER")
            ' OWNER packs two values: the first five characters are the owner and the rest is the
            ' DAG, so 'ABC  SYSTM' gives owner ABC and DAG SYSTM.
            _owner = Regex.Match(own, "^.{5}").Value.Trim
            _dag = Regex.Match(own, "(?<=^.{5}).*").Value.Trim
            _share = dr.GetBoolean("SHARED")
            _layout = dr.GetString("LAYOUT").TrimEnd
            _analQ0 = dr.GetString("ANAL_Q0").Trim
            _analQ9 = dr.GetString("ANAL_Q9").Trim
            _analQ8 = dr.GetString("ANAL_Q8").Trim
            _analQ7 = dr.GetString("ANAL_Q7").Trim
            _analQ6 = dr.GetString("ANAL_Q6").Trim
            _analQ5 = dr.GetString("ANAL_Q5").Trim
            _analQ4 = dr.GetString("ANAL_Q4").Trim
            _analQ3 = dr.GetString("ANAL_Q3").Trim
            _analQ2 = dr.GetString("ANAL_Q2").Trim
            _analQ1 = dr.GetString("ANAL_Q1").Trim
            _SQLText = dr.GetString("SQL_TEXT").Trim
            _HeaderText = dr.GetString("HEADER_TEXT").Trim
            _FooterText = dr.GetString("FOOTER_TEXT").Trim

        End Sub

        ''' <summary>
        ''' NextResult is called before each list because the reader still sits on the header result
        ''' set, and the order (selected, then filters) must match the stored procedure.
        ''' </summary>
        Private Sub FetchChildren(ByVal dr As Csla.Data.SafeDataReader)
            dr.NextResult()
            _selected = QDFields.GetQDFields(dr)
            _selected._FieldID_Start_No = 0

            dr.NextResult()
            _filters = QDFields.GetQDFields(dr)
            _filters._FieldID_Start_No = 100
        End Sub

        ''' <summary>
        ''' Writes the header row and then both child lists on one open connection; no transaction
        ''' is opened here.
        ''' </summary>
        Protected Overrides Sub DataPortal_Insert()

            Using cn As New SqlConnection(Database.LanletecConnection)
                cn.Open()
                Me.ExecuteInsert(cn)
                Me.UpdateChildren(cn)
            End Using


        End Sub

        Private Sub ExecuteInsert(ByVal cn As SqlConnection)

            Using cm As SqlCommand = cn.CreateCommand
                cm.CommandType = CommandType.StoredProcedure
                cm.CommandText = "velvatix_QD_InsertUpdate"

                AddInsertParameters(cm)


                cm.ExecuteNonQuery()
            End Using

        End Sub

        ''' <summary>
        ''' Used for both insert and update, since both call the same stored procedure. OWNER is
        ''' rebuilt from the owner and the DAG, each fitted to five characters, and FetchObject
        ''' splits them apart again.
        ''' </summary>
        Private Sub AddInsertParameters(ByVal cm As SqlCommand)

            cm.Parameters.AddWithValue("@DTB", _DTB)
            cm.Parameters.AddWithValue("@QD_ID", _qdId)
            cm.Parameters.AddWithValue("@DESCRIPTN", _descriptn)
            Dim OWNER As String = StrUtilities.FitRight(_owner, 5, " "c) + StrUtilities.FitRight(_dag, 5, " "c)
            cm.Parameters.AddWithValue("@OWNER", OWNER)
            cm.Parameters.AddWithValue("@SHARED", _share)
            cm.Parameters.AddWithValue("@LAYOUT", _layout)
            cm.Parameters.AddWithValue("@ANAL_Q0", _analQ0)
            cm.Parameters.AddWithValue("@ANAL_Q9", _analQ9)
            cm.Parameters.AddWithValue("@ANAL_Q8", _analQ8)
            cm.Parameters.AddWithValue("@ANAL_Q7", _analQ7)
            cm.Parameters.AddWithValue("@ANAL_Q6", _analQ6)
            cm.Parameters.AddWithValue("@ANAL_Q5", _analQ5)
            cm.Parameters.AddWithValue("@ANAL_Q4", _analQ4)
            cm.Parameters.AddWithValue("@ANAL_Q3", _analQ3)
            cm.Parameters.AddWithValue("@ANAL_Q2", _analQ2)
            cm.Parameters.AddWithValue("@ANAL_Q1", _analQ1)
            cm.Parameters.AddWithValue("@SQL_TEXT", _SQLText)
            cm.Parameters.AddWithValue("@HEADER_TEXT", _HeaderText)
            cm.Parameters.AddWithValue("@FOOTER_TEXT", _FooterText)


        End Sub

        Protected Overrides Sub DataPortal_Update()

            Using cn As New SqlConnection(Database.LanletecConnection)

                cn.Open()
                ' The header row is written only when the object's own fields changed, while both
                ' child lists are always passed to Update.
                If MyBase.IsDirty Then
                    Me.ExecuteUpdate(cn)
                End If

                Me.UpdateChildren(cn)

            End Using

        End Sub

        Private Sub ExecuteUpdate(ByVal cn As SqlConnection)

            Using cm As SqlCommand = cn.CreateCommand

                cm.CommandType = CommandType.StoredProcedure
                cm.CommandText = "velvatix_QD_InsertUpdate"

                AddInsertParameters(cm)

                cm.ExecuteNonQuery()

            End Using

        End Sub

        Private Sub UpdateChildren(ByVal cn As SqlConnection)

            _selected.Update(cn, Me)
            _filters.Update(cn, Me)

        End Sub

        ''' <summary>
        ''' Deletes by this object's code through the same path the static DeleteQD reaches via
        ''' DataPortal.Delete.
        ''' </summary>
        Protected Overrides Sub DataPortal_DeleteSelf()

            DataPortal_Delete(New Criteria(_qdId))

        End Sub

        Private Sub DataPortal_Delete(ByVal criteria As Criteria)

            Using cn As New SqlConnection(Database.LanletecConnection)
                cn.Open()
                Me.ExecuteDelete(cn, criteria)
            End Using

        End Sub

        ''' <summary>
        ''' Deletes the header row and then the detail rows for the same code and database, as two
        ''' statements on one command without a transaction. _DTB holds the current context database
        ''' code set in the constructor.
        ''' </summary>
        Private Sub ExecuteDelete(ByVal cn As SqlConnection, ByVal criteria As Criteria)

            Using cm As SqlCommand = cn.CreateCommand
                cm.CommandType = CommandType.Text
                cm.CommandText = (New XElement("Script", _
                             "DELETE FROM [dbo].[velvatix_QD] WHERE [QD_ID] = N'", _
                             SqlLiteral(criteria.QdId), _
                             "' AND [DTB] = N'", _
                             SqlLiteral(_DTB), _
                             "'" + vbLf + "                              ")).Value.Trim
                cm.ExecuteNonQuery()

                cm.CommandText = (New XElement("Script", _
                                         "DELETE FROM velvatix_QDD WHERE (DTB = N'", _
                                         SqlLiteral(_DTB), _
                                         "') AND (QD_ID = N'", _
                                         SqlLiteral(criteria.QdId), _
                                         "')", _
                                         vbLf + "                          ")).Value.Trim
                cm.ExecuteNonQuery()
            End Using

        End Sub

#End Region

        ''' <summary>
        ''' Takes the Leaf of the name and removes hyphens, slashes, backslashes, whitespace, dots
        ''' and commas, so AB-C.1 becomes ABC1.
        ''' </summary>
        Private Shared Function NormalizeTableName(ByVal OriginalName As String) As String
            Return Regex.Replace(OriginalName.Leaf(), "[-,\/,\\,\s,\.]", String.Empty)
        End Function

        ''' <summary>
        ''' Refreshes the cached query list, then returns True and sets RealQDID for the first
        ''' stored code whose normalized form equals pQDID exactly. pQDID itself is not normalized,
        ''' so it must already be in that form, and RealQDID is left unchanged when nothing matches.
        ''' </summary>
        Public Shared Function ExistsLike(ByVal pQDID As String, ByRef RealQDID As String) As Boolean

            QDInfoList.InvalidateCache()
            Dim _result As Boolean = False
            For Each qdi As QDinfo In QDInfoList.GetQDInfoList
                If NormalizeTableName(qdi.QdId) = pQDID Then
                    RealQDID = qdi.QdId
                    _result = True
                    Exit For
                End If
            Next
            Return _result
        End Function
        ''' <summary>
        ''' Counts rows with this code in the current context database; any positive count means the
        ''' query exists.
        ''' </summary>
        Public Shared Function Exists(ByVal qdId As String) As Boolean
            Dim _sql As String = (New XElement("Script",
                                           "SELECT COUNT(*) FROM [dbo].[velvatix_QD] WHERE [QD_ID]='",
                                           SqlLiteral(qdId),
                                           "' AND [DTB]='",
                                           SqlLiteral(velvatixContext.CurrentBECode),
                                           "'")).Value.Trim()

            Return SQLCommander.GetScalarInteger(_sql, "") > 0
        End Function

        Public Function CloneBO(ByVal newId As String) As Object Implements IGenPartObject.CloneBO
            Return CloneQD(newId)
        End Function

        Public Function getBO1(ByVal id As String) As Object Implements IGenPartObject.GetBO
            Return GetQD(id)
        End Function

        ''' <summary>
        ''' Standard reference commands followed by this object's own commands, with '|' entries
        ''' separating the groups.
        ''' </summary>
        Public Function myCommands() As String() Implements IGenPartObject.myCommands
            Dim _result As List(Of String) = velvatix.Helper.Action.StandardReferenceCommands().ToList
            _result.Add("|")
            _result.Add("Extract")
            _result.Add("Report")
            _result.Add("Excel")
            _result.Add("Word")
            _result.Add("|")
            _result.Add("Design")
            Return _result.ToArray
        End Function

        Public Function myFullName() As String Implements IGenPartObject.myFullName
            Return Me.GetType.ToString
        End Function

        Public Function myName() As String Implements IGenPartObject.myName
            Return STR_QD
        End Function

        Public Function myQueryList() As System.Collections.IList Implements IGenPartObject.myQueryList
            Return QDInfoList.GetQDInfoList
        End Function

        Public Function GetVariable(ByVal varname As String) As iEvalValue Implements iVariableBag.GetVariable
            'from filters
            For Each _filterFld As Field In Filters
                If _filterFld.isUserDefinedParameter AndAlso _filterFld.MyCode = varname Then
                    Return New EvalVariable(_filterFld.FilterFromDBValue, GetType(String))
                ElseIf _filterFld.MyCode + "_T" = varname Then
                    Return New EvalVariable(_filterFld.FilterToDBValue, GetType(String))
                End If
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' Replaces {key} placeholders in every filter's FilterFrom and FilterTo with the
        ''' dictionary values, ignoring case; with key BU and value B01, a FilterFrom of {bu}
        ''' becomes B01. The key is inserted into the regex pattern as is, so regex metacharacters
        ''' in it act as pattern syntax.
        ''' </summary>
        Public Sub DecorateFilters(ByVal dic As System.Collections.Generic.Dictionary(Of String, String))

            If dic Is Nothing Then Exit Sub
            If Filters Is Nothing Then Exit Sub
            For Each fl As Field In Filters
                For Each entr As KeyValuePair(Of String, String) In dic
                    fl.FilterFrom = Regex.Replace(fl.FilterFrom, "\{" + entr.Key.Trim + "\}", entr.Value, RegexOptions.IgnoreCase)
                    fl.FilterFrom = StrUtilities.Nz(fl.FilterFrom, "!")
                    fl.FilterTo = Regex.Replace(fl.FilterTo, "\{" + entr.Key.Trim + "\}", entr.Value, RegexOptions.IgnoreCase)
                Next
            Next
        End Sub

        ''' <summary>
        ''' True as soon as any filter bound contains a {...} placeholder of the kind
        ''' DecorateFilters replaces; an empty or missing filter list gives False.
        ''' </summary>
        Public Function HavingContextVariableInFilters() As Boolean
            If _filters Is Nothing OrElse _filters.Count = 0 Then Return False
            For Each f As Field In Filters
                If f.FilterFrom.MatchesRegExp("\{.+\}", True) Then Return True
                If f.FilterTo.MatchesRegExp("\{.+\}", True) Then Return True
            Next
            Return False
        End Function

        ''' <summary>
        ''' Adds a filter for each dictionary entry whose key names a field of the current source.
        ''' The key is first tried upper-cased as AnalQ0\KEY and then in its DBColumnName form, so
        ''' for AnalQ0 GL and key acct the first attempt is GL\ACCT. Empty keys and keys that match
        ''' neither form are skipped.
        ''' </summary>
        Public Sub AddFilterDictionary(ByVal dic As Dictionary(Of String, String))

            If Not dic Is Nothing Then
                Dim _lst As List(Of Field) = SelectionList.GetSelectionList(Me.AnalQ0)

                'we match only full name Bla/Pttrn
                For Each kv In dic
                    If String.IsNullOrEmpty(kv.Key) Then
                        Continue For
                    End If
                    Dim fieldCode As String
                    Dim fld As Field = Nothing
                    fieldCode = String.Format("{0}\{1}", AnalQ0, kv.Key.ToUpper)
                    If SelectionList.ContainsField(AnalQ0, fieldCode, fld) Then
                        fld.FilterFrom = kv.Value
                        AddFilter(fld)
                    Else
                        fieldCode = String.Format("{0}\{1}", AnalQ0, kv.Key.DBColumnName)
                        If SelectionList.ContainsField(AnalQ0, fieldCode, fld) Then
                            fld.FilterFrom = kv.Value
                            AddFilter(fld)
                        End If
                    End If
                Next
            End If

        End Sub
    End Class

End Namespace
