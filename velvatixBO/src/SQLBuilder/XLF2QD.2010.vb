Imports velvatix.Helper
Imports velvatix.Helper.Context
Imports System.Data.SqlClient
Imports System.Collections.Generic
Imports System.Text.RegularExpressions
Imports Csla
Imports System.Data

Namespace SQLBuilder

    ''' <summary>
    ''' Turns a formula text into a QD query definition. Parse builds a cached template of filters
    ''' and outputs. Each BuildQD, Extract or ExtractScalar call clones that template, substitutes
    ''' {P} parameters and the entity and ledger values, then builds or runs the SQL.
    ''' </summary>
    Public Class XLF2QD

        ''' <summary>
        ''' Aggregate names that OutputInfo writes into Field.Agregate, chosen by the E= code.
        ''' </summary>
        Public Const STR_SUM As String = "SUM"
        Public Const STR_COUNT As String = "COUNT"
        Public Const STR_AVERAGE As String = "AVG"
        Public Const STR_MINIMUM As String = "MIN"
        Public Const STR_MAXIMUM As String = "MAX"
        Public Const STR_DISTINCTSUM As String = "DISTINCT SUM"
        Public Const STR_DISTINCTCOUNT As String = "DISTINCT COUNT"
        Public Const STR_DISTINCTAVERAGE As String = "DISTINCT AVG"

        Private _QD As QD
        Private _formularText As String = String.Empty
        Private _database As String = String.Empty
        Private _ledger As String = String.Empty
        Private _databaseValue As String = String.Empty
        Private _ledgerValue As String = String.Empty

        ''' <summary>
        ''' Parameter values keyed by index; a marker such as {P}2 is resolved with key 2.
        ''' </summary>
        Private _parameters As New Dictionary(Of Integer, String)

        Friend ReadOnly Property FormulaText() As String
            Get
                Return _formularText
            End Get
        End Property

        ''' <summary>
        ''' The database and ledger codes are extracted at once, while the formula itself is parsed
        ''' only on first use.
        ''' </summary>
        Public Sub New(ByVal pFormularText As String)
            If _formularText <> pFormularText Then
                _QD = Nothing
            End If
            _formularText = pFormularText
            _database = GetDatabaseCode(_formularText)
            _ledger = GetLedgerCode(_formularText)
        End Sub

        Public Shared Function GetDatabaseCode(ByVal pFormular As String) As String
            ' Takes the text after "0,2," up to the next comma; for example, "0,2,DEMO,GL_T"
            ' yields DEMO, which may itself be a {P} marker.
            Dim regExpression As String = "(?<=0\,2\,)[^\,]+"
            Return Regex.Match(pFormular, regExpression).Value
        End Function

        Public Shared Function GetLedgerCode(ByVal pFormular As String) As String
            ' Takes the F= value whose key is the ledger path, written with either slashes or
            ' backslashes; for example, ",F=L1,K=\LA\Ledger" yields L1.
            Dim regExpression As String = "(?<=F\=)[^\,]+(?=\,K\=\/LA\/Ledger)|(?<=F\=)[^\,]+(?=\,K\=\\LA\\Ledger)"
            Return Regex.Match(pFormular, regExpression).Value
        End Function

#Region " Parsing formula "
        ''' <summary>
        ''' Collects one filter's key (K), from value (F), to value (T) and the table code, and
        ''' turns them into a Field.
        ''' </summary>
        Private Class FilterInfo
            Public _K As String = String.Empty
            Public _F As String = String.Empty
            Public _T As String = String.Empty
            Public _AnalQ0 As String = String.Empty
            Friend Function BuildField() As Field
                ' A single leading slash or backslash is dropped from the key before it is used.
                _K = Regex.Replace(_K, "^\\|^\/", String.Empty)
                Dim myDimFilter As Field = Nothing
                Dim myFilter As Field = Nothing
                ' Keys starting with @ are built directly, labelled from the resource text of
                ' their leaf, and get a period or date filter type from their name. Any other key
                ' must exist in the table's selection dictionary, otherwise an
                ' InvalidConstraintException stops the parse.
                If _K.StartsWith("@") Then
                    myDimFilter = New Field(String.Empty, _K, SatResourceProxy.ResStr(_K.Leaf()), String.Empty, False)
                    myDimFilter.FilterFrom = _F
                    myDimFilter.FilterTo = _T
                    If _K.MatchesRegExp("_PERIOD", True) Then
                        myDimFilter.SetFilterType("SP")
                    ElseIf _K.MatchesRegExp("_DATE", True) Then
                        myDimFilter.SetFilterType("SD")
                    End If
                Else
                    If SelectionList.ContainsField(_AnalQ0, _K, myFilter) Then
                        myDimFilter = myFilter.CloneFilter()
                        myDimFilter.FilterFrom = _F
                        myDimFilter.FilterTo = _T
                    Else
                        Throw New InvalidConstraintException(String.Format("Dictionary of {0} doesnot contains field {1}", _AnalQ0, _K))
                    End If
                End If
                Return myDimFilter
            End Function
            ''' <summary>
            ''' Recognises ledger keys so Parse can leave them out of the filters; the ledger value
            ''' comes separately through GetLedgerCode.
            ''' </summary>
            Friend Function isLedgerField() As Boolean
                Return Regex.IsMatch(_K, "LA\\Ledger|LA\\Ldg|LA\/Ledger|LA\/Ldg", RegexOptions.IgnoreCase)
            End Function
        End Class
        ''' <summary>
        ''' Collects one output's aggregate code (E), field (O) and substring spec (C), and turns
        ''' them into a Field.
        ''' </summary>
        Private Class OutputInfo
            Public _E As String = String.Empty
            Public _O As String = String.Empty
            Public _C As String = String.Empty
            Public Function BuildField() As Field
                _O = Regex.Replace(_O, "^\\|^\/", String.Empty)
                Dim myAnal As New Field(String.Empty, _O, String.Empty, String.Empty, False)

                ' The magnitude of the code picks the aggregate and a minus sign marks a reversed
                ' sum; for example, E=-3 gives AVG with _reversedSum set. An empty or unknown code
                ' gives no aggregate.
                Select Case _E
                    Case "1", "-1"
                        myAnal.Agregate = STR_SUM
                    Case "2", "-2"
                        myAnal.Agregate = STR_COUNT
                    Case "3", "-3"
                        myAnal.Agregate = STR_AVERAGE
                    Case "4", "-4"
                        myAnal.Agregate = STR_MINIMUM
                    Case "5", "-5"
                        myAnal.Agregate = STR_MAXIMUM
                    Case "6", "-6"
                        myAnal.Agregate = STR_DISTINCTSUM
                    Case "7", "-7"
                        myAnal.Agregate = STR_DISTINCTCOUNT
                    Case "8", "-8"
                        myAnal.Agregate = STR_DISTINCTAVERAGE
                    Case Else
                        myAnal.Agregate = String.Empty
                End Select

                If _E.StartsWith("-") Then myAnal._reversedSum = True
                ' Only a four-digit C is used, split into a two-digit start and a two-digit
                ' length; for example, C=0305 gives start 03 and length 05.
                If _C.MatchesRegExp("^[0-9]{4}$", True) Then
                    myAnal.SubFieldStart = Strings.Left(_C, 2)
                    myAnal.SubFieldLen = Strings.Right(_C, 2)
                End If

                Return myAnal
            End Function
        End Class

        Private Sub Parse()

            ' Parsing runs once per instance, and later calls reuse the cached _QD. An empty
            ' formula stops with a business-rule error.
            If _QD IsNot Nothing Then Exit Sub
            If String.IsNullOrEmpty(_formularText) Then ExceptionThower.BusinessRuleStop("Formula is empty")

            TextLogger.Debug("Parsing TT formula: {0}", _formularText)

            ' The table code follows the database segment; for example, "0,2,DEMO,GL_T" yields
            ' GL_T.
            Dim regExpression As String = "(?<=0\,2\,[^\,]+\,)[_A-Z0-9]{1,}" 'table
            Dim myTable As String = Regex.Match(_formularText, regExpression).Value

            _QD = QD.NewQD("temporary")
            _QD.Descriptn = SatResourceProxy.ResStr("Adhoc Drilldown Query")
            _QD.AnalQ0 = myTable
            Dim paramsList As New List(Of String)
            ' Each match is one tag with its value, running up to the next F, T, K, E, O or C tag,
            ' so values may contain commas. Matching right to left lists the tags in reverse
            ' order; for example, ",F=a,T=b,K=X" becomes K=X, T=b, F=a.
            For Each myMatch As Match In Regex.Matches(_formularText, "\,[F,T,K]=((?!\,[F,T,K,E,O,C]=).)+", RegexOptions.RightToLeft)
                paramsList.Add(Regex.Replace(myMatch.Value, "^,", String.Empty))
            Next

            ' prepare filters
            Dim myFilterInfo As FilterInfo = Nothing
            Dim myFilter As Field
            Dim myLine As String
            ' Because the order is reversed, each K= opens a filter and the T= and F= after it
            ' belong to that filter. The previous filter is completed when the next K= arrives,
            ' and an F or T that comes before any K is dropped.
            For Each myLine In paramsList
                If myLine.StartsWith("K=") Then
                    If myFilterInfo IsNot Nothing AndAlso Not myFilterInfo.isLedgerField() Then
                        myFilter = myFilterInfo.BuildField
                        _QD.AddFilter(myFilter)
                        TextLogger.Debug("Filter {0}. From {1} till {2}", myFilter.TreeCode, myFilter.FilterFrom, myFilter.FilterTo)
                    End If
                    Dim myNewFilterInfo As New FilterInfo
                    myNewFilterInfo._K = myLine.Replace("K=", String.Empty)
                    myNewFilterInfo._AnalQ0 = _QD.AnalQ0
                    myFilterInfo = myNewFilterInfo
                ElseIf myLine.StartsWith("T=") Then
                    If myFilterInfo IsNot Nothing Then
                        myFilterInfo._T = myLine.Replace("T=", String.Empty)
                    End If
                ElseIf myLine.StartsWith("F=") Then
                    If myFilterInfo IsNot Nothing Then
                        myFilterInfo._F = myLine.Replace("F=", String.Empty)
                    End If
                End If
            Next

            ' After the loop, the last open filter is completed unless it is the ledger key.
            If myFilterInfo IsNot Nothing AndAlso Not myFilterInfo.isLedgerField Then
                _QD.AddFilter(myFilterInfo.BuildField)
            End If

            paramsList.Clear()
            ' Outputs are read left to right. Each value stops at a comma (O and C also stop at a
            ' quote), so removing commas only strips the leading separator.
            For Each myMatch As Match In Regex.Matches(_formularText, "\,O=[^\,\""]+|\,E=[^\,]*|\,C=[^\,\""]+")
                paramsList.Add(myMatch.Value.Replace(",", String.Empty))
            Next

            ' prepare output
            Dim myOutputInfo As OutputInfo = Nothing
            ' E= opens an output and the O= and C= that follow fill it, so in the formula each E
            ' must come before its O and C; for example, ",E=1,O=AMT" gives SUM of AMT.
            For Each myLine In paramsList
                If myLine.StartsWith("E=") Then
                    If Not myOutputInfo Is Nothing Then
                        Dim myField As Field = myOutputInfo.BuildField
                        _QD.Selected.AddField(myField)
                        TextLogger.Debug("Output {0}. Aggregate: {1}", myField.TreeCode, myField.Agregate)
                    End If
                    Dim myNewOutputInfo As New OutputInfo
                    myNewOutputInfo._E = myLine.Replace("E=", String.Empty)
                    myOutputInfo = myNewOutputInfo
                ElseIf myLine.StartsWith("O=") Then
                    If Not myOutputInfo Is Nothing Then
                        myOutputInfo._O = myLine.Replace("O=", String.Empty)
                    End If
                ElseIf myLine.StartsWith("C=") Then
                    If Not myOutputInfo Is Nothing Then
                        myOutputInfo._C = myLine.Replace("C=", String.Empty)
                    End If
                End If
            Next

            If Not myOutputInfo Is Nothing Then
                _QD.Selected.AddField(myOutputInfo.BuildField)
            End If

        End Sub

        ''' <summary>
        ''' The first value given for an index is kept, and later calls with the same index are
        ''' ignored.
        ''' </summary>
        Public Sub AddParameter(ByVal ParamIndex As Integer, ByVal ParamValue As String)
            If Not _parameters.ContainsKey(ParamIndex) Then
                _parameters.Add(ParamIndex, ParamValue)
            End If
        End Sub

        ''' <summary>
        ''' Resolves {P} markers on the given clone. Every marker index must have been added through
        ''' AddParameter, because a missing key throws KeyNotFoundException. Database and ledger
        ''' codes that are not parameters take the current context values.
        ''' </summary>
        Private Sub FillParameters(ByRef pQD As QD)
            If pQD Is Nothing Then Exit Sub
            'analytical database
            If Not _database.StartsWith("{P}") Then   ' if not parameter
                _databaseValue = velvatixContext.CurrentBECode()
            Else
                _databaseValue = _parameters(_database.Replace("{P}", String.Empty))
            End If

            ' The resolved values are stored on the QD and kept in fields that Extract passes to
            ' BuildSQL, so this step must run before BuildSQL.
            pQD._XL_DTB = _databaseValue
            TextLogger.Debug("Formula run in entity: {0}={1}", _database, _databaseValue)

            'ledger database
            If Not _ledger.StartsWith("{P}") Then   ' if not parameter
                _ledgerValue = velvatixContext.CurrentLDG()
            Else
                _ledgerValue = _parameters(_ledger.Replace("{P}", String.Empty))
            End If

            pQD._XL_LDG = _ledgerValue
            TextLogger.Debug("Formula run in ledger: {0}={1}", _ledger, _ledgerValue)

            ' filters
            For Each x As Field In pQD.Filters
                If x.FilterFrom.StartsWith("{P}") Then
                    x.FilterFrom = _parameters(x.FilterFrom.Replace("{P}", String.Empty))
                    TextLogger.Debug("filter from {0}={1}", x.TreeCode, x.FilterFrom)
                End If
                If x.FilterTo.StartsWith("{P}") Then
                    x.FilterTo = _parameters(x.FilterTo.Replace("{P}", String.Empty))
                    TextLogger.Debug("filter to {0}={1}", x.TreeCode, x.FilterTo)
                End If
            Next
        End Sub

#End Region

        ''' <summary>
        ''' Returns a filled clone without running any SQL.
        ''' </summary>
        Public Function BuildQD() As QD
            Parse()
            Dim myQD As QD = _QD.Clone
            FillParameters(myQD)
            Return myQD
        End Function

        Public Function Extract() As DataTable
            Parse()
            Dim myQD As QD = _QD.Clone
            FillParameters(myQD)
            Dim mySQL As String = myQD.BuildSQL(_databaseValue, _ledgerValue)
            ' Ad hoc parameter codes are replaced longest first. This stops a shorter code from
            ' breaking a longer one that contains it; for example, replacing @P1 first would turn
            ' @P10 into the value followed by 0.
            For Each x As String In myQD.DetectAdhocParams.OrderByDescending(Function(p) p.Length)
                mySQL = mySQL.Replace(x, myQD.Filters.getFieldByCode(x, False).FilterFromDBValue)
            Next
            ' Empty SQL returns an empty table without querying the database.
            If String.IsNullOrEmpty(mySQL) Then
                Return New DataTable
            Else
                Return SQLCommander.Extract(mySQL, myQD.MyDedicatedConStr, 0)
            End If
        End Function

        Public Function ExtractScalar() As Decimal
            Parse()
            Dim myQD As QD = _QD.Clone
            FillParameters(myQD)
            Dim mySQL As String = String.Empty
            mySQL = myQD.BuildSQL(_databaseValue, _ledgerValue)
            For Each x As String In myQD.DetectAdhocParams.OrderByDescending(Function(p) p.Length)
                mySQL = mySQL.Replace(x, myQD.Filters.getFieldByCode(x, False).FilterFromDBValue)
            Next
            ' Uses the same substitution as Extract but returns a single decimal value.
            Return SQLCommander.GetScalarDecimal(mySQL, myQD.MyDedicatedConStr)
        End Function

    End Class

End Namespace
