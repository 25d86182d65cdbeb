Imports System.Text.RegularExpressions
Imports System.Globalization
Imports Csla.Data
Imports velvatix.Helper
Imports System.Data.SqlClient
Imports Csla
Imports velvatix.UsrMan

Namespace SQLBuilder

''' <summary>
''' Persists one field of a query definition (column, filter or expression) and turns it into SQL
''' fragments: select text, aggregate, join chain and WHERE condition. Its state comes from the data
''' reader, the public constructor or a clone, and goes back through one stored procedure.
''' </summary>
<Serializable()> _
Public Class Field
    Inherits BusinessBase(Of Field)
    Implements IComparable, IInfo

    Const UNICODE As String = "uni"
    Const STR_SD As String = "SD"
    Const STR_SP As String = "SP"

    ''' <summary>
    ''' When set, the FilterFrom and FilterTo setters ignore new values, so a preset filter cannot
    ''' be changed through the properties.
    ''' </summary>
    Public _IsFixFilter As Boolean = False

    Private _fieldId As Integer

    Private _Code As String = String.Empty
    Private _descriptn As String = String.Empty
    Private _ftype As String = String.Empty
    Private _subFieldStart As Integer
    Private _subFieldLen As Integer
    Private _sort As String = String.Empty
    Private _agregate As String = String.Empty

    Private _TreeCode As String = String.Empty

    Private _isFilter As Boolean = False
    ''' <summary>
    ''' Friend filter fields can be written directly by sibling classes, which skips both the
    ''' fix-filter guard and PropertyHasChanged, so such writes neither run rules nor mark the
    ''' object dirty.
    ''' </summary>
    Friend _filterFrom As String = String.Empty
    Friend _filterTo As String = String.Empty

    Private _expression As String = String.Empty
    Private _isAddin As Boolean = False
    Public _reversedSum As Boolean
    Private _orderBy As Integer

    ''' <summary>
    ''' _forcedAND is set to True by CloneDrillDownFilter; neither flag is read anywhere in this
    ''' class.
    ''' </summary>
    Public _forcedAND As Boolean = False
    Public _forcedOR As Boolean = False

    ''' <summary>
    ''' The unsafe pattern covers statement separators, comment markers, DML/DDL keywords followed
    ''' by whitespace, and any single quote. SQLInjectionCheck first collapses escaped quote pairs,
    ''' so only a lone quote trips the last alternative.
    ''' </summary>
    Private Shared UnsafePattern As String = ";|--|SELECT\s|DROP\s|DELETE\s|INSERT\s|UPDATE\s|[']{1}"

    Public ReadOnly Property FieldID As Integer
        Get
            Return _fieldId
        End Get
    End Property

    Public ReadOnly Property Code As String Implements IInfo.Code
        Get
            Return _Code
        End Get
    End Property

    ''' <summary>
    ''' LookUp is the trimmed field type and is empty when no type is set; FilterFromDBValue and
    ''' FilterToDBValue branch on it.
    ''' </summary>
    Public ReadOnly Property LookUp As String Implements IInfo.LookUp
        Get
            If String.IsNullOrEmpty(_ftype) Then
                Return String.Empty
            Else
                Return _ftype.Trim
            End If
        End Get
    End Property

    ''' <summary>
    ''' Replaces the type in place without PropertyHasChanged or MarkDirty, so a save skips the
    ''' field unless something else has made it dirty.
    ''' </summary>
    Friend Sub SetFilterType(value As String)
        value = Nz(value, String.Empty).Trim
        If _ftype.Equals(value) Then
            'do nothing
        Else
            _ftype = value
        End If
    End Sub

    Public ReadOnly Property Description As String Implements IInfo.Description
        Get
            ' When no description is stored, a resource string keyed by the Pascal-converted leaf
            ' code is shown. A leaf containing "*" gives an empty MyCode key.
            If String.IsNullOrEmpty(_descriptn) Then
                Return SatResourceProxy.ResStr(MyCode.PascalConv)
            Else
                Return _descriptn
            End If
        End Get
    End Property

    Protected Overrides Function GetIdValue() As Object
        Return _fieldId
    End Function

    ''' <summary>
    ''' Ordering uses only Code, compared with Visual Basic string operators, so the Option Compare
    ''' setting decides case sensitivity. Nothing sorts after any field.
    ''' </summary>
    Public Function CompareTo(ByVal obj As Object) As Integer Implements System.IComparable.CompareTo

        If obj Is Nothing Then
            Return 1
        Else
            Dim c As Field = CType(obj, Field)

            If Me._Code > c._Code Then
                Return 1
            ElseIf Me._Code = c._Code Then
                Return 0
            ElseIf Me._Code < c._Code Then
                Return -1
            Else
                Return 0
            End If
        End If
    End Function

    ''' <summary>
    ''' The operators compare Code alone through CompareTo, whereas Equals also compares IDs when
    ''' both fields are saved, so the two can disagree.
    ''' </summary>
    Public Shared Operator =(ByVal obj1 As Field, ByVal obj2 As Field) As Boolean
        Return obj1.CompareTo(obj2) = 0
    End Operator

    Public Shared Operator <>(ByVal obj1 As Field, ByVal obj2 As Field) As Boolean
        Return obj1.CompareTo(obj2) <> 0
    End Operator

    ''' <summary>
    ''' Add-in fields keep their description. Otherwise a changed text replaces it and marks the
    ''' field dirty so the next save writes it.
    ''' </summary>
    Public Sub DecorateDescriptn(ByVal decoText As String)
        If Me._isAddin OrElse _descriptn.Equals(Nz(decoText, String.Empty)) Then
            'do nothing
            Exit Sub
        End If
        Me._descriptn = decoText
        MarkDirty()
    End Sub

    Public Property SubFieldStart As Integer
        Get
            Return _subFieldStart
        End Get
        Set(ByVal value As Integer)
            ' Every setter below follows the same pattern: it assigns and raises
            ' PropertyHasChanged only on a real change, so rules run and IsDirty is set only when
            ' the value differs.
            If _subFieldStart.Equals(value) Then
                'do nothing
            Else
                _subFieldStart = value
                PropertyHasChanged("SubFieldStart")
            End If
        End Set
    End Property

    Public Property SubFieldLen As Integer
        Get
            Return _subFieldLen
        End Get
        Set(ByVal value As Integer)
            If _subFieldLen.Equals(value) Then
                'do nothing
            Else
                _subFieldLen = value
                PropertyHasChanged("SubFieldLen")
            End If
        End Set
    End Property

    Public Property Expression As String
        Get
            Return _expression
        End Get
        Set(ByVal value As String)
            ' Nothing is normalised to empty so that Equals can run on the stored string and
            ' isExpression sees empty rather than null.
            value = Nz(value, String.Empty)

            If _expression.Equals(value) Then
                'do nothing
            Else
                _expression = value
                PropertyHasChanged("Expression")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Copies type, expression and description from another field. The type and description fields
    ''' are written directly and MarkDirty makes sure the copy is saved even when Expression was
    ''' unchanged.
    ''' </summary>
    Public Sub CopyExpression(ByVal f As Field)
        _ftype = f.LookUp
        Expression = f.Expression
        _descriptn = f.Description
        MarkDirty()
    End Sub

    Public Property Sort As String
        Get
            Return _sort
        End Get
        Set(ByVal value As String)
            value = Nz(value, String.Empty)
            If _sort.Equals(value) Then
                'do nothing
            Else
                _sort = value
                PropertyHasChanged("Sort")
            End If
        End Set
    End Property

    Public Function GetPosition() As Integer
        Return Nz(_sort, 0)
    End Function

    Public Property OrderBy As Integer
        Get
            ' Expressions and ad hoc parameters always report 0, whatever value is stored, so they
            ' never take part in ordering.
            If isExpression() OrElse isAdhoc() Then
                Return 0
            End If

            Return _orderBy
        End Get
        Set(ByVal value As Integer)
            If _orderBy.Equals(value) Then
                'do nothing
            Else
                _orderBy = value
                PropertyHasChanged("OrderBy")
            End If
        End Set
    End Property

    Public Property Agregate As String
        Get
            Return _agregate
        End Get
        Set(ByVal value As String)
            value = Nz(value, String.Empty)
            If _agregate.Equals(value) Then
                'do nothing
            Else
                _agregate = value
                PropertyHasChanged("Agregate")
            End If
        End Set
    End Property

    Public ReadOnly Property IsFilter As Boolean
        Get
            Return _isFilter
        End Get
    End Property

    Public Property FilterFrom As String
        Get
            Return _filterFrom
        End Get
        Set(ByVal value As String)
            ' Null becomes empty. While _IsFixFilter is True the value is dropped silently and no
            ' rule runs.
            value = Nz(value, String.Empty)

            If _filterFrom.Equals(value) Then
                'do nothing
            ElseIf Not _IsFixFilter Then
                _filterFrom = value
                PropertyHasChanged("FilterFrom")
            End If
        End Set
    End Property

    Public Property FilterTo As String

        Get
            Return _filterTo
        End Get
        Set(ByVal value As String)
            value = Nz(value, String.Empty)

            If _filterTo.Equals(value) Then
                'do nothing
            ElseIf Not _IsFixFilter Then
                _filterTo = value
                PropertyHasChanged("FilterTo")
            End If
        End Set
    End Property

    Public ReadOnly Property FilterFromDBValue() As String
        Get
            ' SP is tested before SD and both before the "Date" regex, so a type holding several
            ' of these tokens takes the first matching branch; unmatched types return the raw
            ' filter text.
            If LookUp.Contains(STR_SP) Then
                Return CStr(SmartPeriod.StringToPeriod(_filterFrom).DBValue)
            ElseIf LookUp.Contains(STR_SD) Then
                Return CStr(Nz(New SmartDate(_filterFrom).DBValue, String.Empty))
            ElseIf LookUp.MatchesRegExp("Date", True) Then
                Return (New SmartDate(_filterFrom)).ToString("yyyy-MM-dd")
            Else
                Return _filterFrom
            End If
        End Get

    End Property

    Public ReadOnly Property FilterToDBValue() As String
        Get
            If LookUp.Contains(STR_SP) Then
                Return CStr(SmartPeriod.StringToPeriod(_filterTo).DBValue)
            ElseIf LookUp.Contains(STR_SD) Then
                Return CStr(Nz(New SmartDate(_filterTo).DBValue, String.Empty))
            ElseIf LookUp.MatchesRegExp("Date", True) Then
                Return (New SmartDate(_filterTo)).ToString("yyyy-MM-dd")
            Else
                Return _filterTo
            End If
        End Get
    End Property

    ''' <summary>
    ''' Walks from this field's family up through its ancestors while StopAtFamily sorts before the
    ''' current container. Each leaf not yet in RegisteredAliasList gets its join clause, which is
    ''' prepended, so the outermost ancestor's join comes first.
    ''' </summary>
    Friend Function MyJoinClause(ByVal StopAtFamily As String, ByRef RegisteredAliasList As List(Of String)) As String
        If isEmpty() Then Return String.Empty

        Dim joinClause As String = String.Empty
        Dim container As String = MyFamily

        While StopAtFamily < container
            ' The alias list is passed ByRef and shared across fields, so a table already joined
            ' for an earlier field is not joined again.
            If Not RegisteredAliasList.Contains(container.Leaf) Then
                joinClause = "  " & Joins.GetJoinClause(container.Parent, container.Leaf) & " " & Environment.NewLine & joinClause
                RegisteredAliasList.Add(container.Leaf)
            End If
            container = container.Family
        End While

        Return joinClause

    End Function

    ''' <summary>
    ''' With no aggregate the plain formatted column is returned. The format strings ignore argument
    ''' {0} in the DISTINCT cases, so "DISTINCT SUM" becomes "SUM(DISTINCT col)".
    ''' </summary>
    Friend Function AgregateMe() As String
        If String.IsNullOrEmpty(_agregate) Then
            Return FormatMe()
        End If

        Select Case _agregate
            Case "DISTINCT AVG"
                Return String.Format("AVG(DISTINCT {1})", _agregate, FormatMe())
            Case "DISTINCT COUNT"
                Return String.Format("COUNT(DISTINCT {1})", _agregate, FormatMe())
            Case "DISTINCT SUM"
                Return String.Format("SUM(DISTINCT {1})", _agregate, FormatMe())
            Case "SUM"
                ' A reversed SUM negates every value, e.g. "SUM(col * -1)", whatever the type; for
                ' other aggregates negation is applied only when the type begins with N.
                If _reversedSum Then
                    Return String.Format("SUM({1} * -1)", _agregate, FormatMe())
                End If
                Return String.Format("{0}({1})", _agregate, FormatMe())
            Case Else
                If _reversedSum AndAlso _ftype.MatchesRegExp("^N", True) Then
                    Return String.Format("{0}({1} * -1)", _agregate, FormatMe())
                End If

                Return String.Format("{0}({1})", _agregate, FormatMe())

        End Select


    End Function

    ''' <summary>
    ''' Returns the node-formatted code. The substring wrapper is applied only when no aggregate is
    ''' set and both start and length are positive.
    ''' </summary>
    Friend Function FormatMe() As String

        If isEmpty() Then Return String.Empty

        Dim segment As String = _Code.FormatNode

        If _agregate = String.Empty AndAlso _subFieldStart > 0 AndAlso _subFieldLen > 0 Then
            ' For type N, SDN or SPN the value is first converted with STR and trimmed, so start 3
            ' and length 2 give "SUBSTRING(LTRIM(STR(col)),3,2)"; other types take SUBSTRING
            ' directly.
            If _ftype.MatchesRegExp("^N|^SDN|^SPN", True) Then
                segment = String.Format("SUBSTRING(LTRIM(STR({0})),{1},{2})", segment, _subFieldStart, _subFieldLen)
            Else
                segment = String.Format("SUBSTRING({0},{1},{2})", segment, _subFieldStart, _subFieldLen)
            End If
        End If

        Return segment
    End Function

    Friend Function FormatMyParameter(ByVal param As String, Optional isToValue As Boolean = False) As String
        If isEmpty() Then Return String.Empty

        ' Trailing blanks and every "!" are removed before typing, so the empty-value marker "!"
        ' formats as an empty literal.
        param = param.TrimEnd().Replace("!", String.Empty)
        Dim buff As String = param  'by default any text type

        ' Branch order matters. "SDN" must be tested before the plain SD check and "SPN" before
        ' SP, since the shorter tokens also match the longer types. The SDN and SPN branches
        ' return unquoted numbers, while SD and SP values are quoted.
        If String.IsNullOrEmpty(_ftype) Then
            buff = "'" & QuoteLiteral(param) & "'"
        ElseIf _ftype.MatchesRegExp("uni|Strin", True) Then
            buff = "N'" & QuoteLiteral(param) & "'"
        ElseIf _ftype.MatchesRegExp("SDN", True) Then
            buff = (New SmartDate(param)).DBValue.ToString
            Return Nz(buff, 0.ToString)
        ElseIf _ftype.Contains(STR_SD) Then
            buff = String.Format("'{0}'", (New SmartDate(param)).DBValue.ToString)
        ElseIf _ftype.MatchesRegExp("Date", True) Then
            ' For an upper bound the date gets " 23:59:59" appended, so a BETWEEN ending on that
            ' day includes its whole day.
            If isToValue Then
                buff = String.Format("'{0}'", (New SmartDate(param)).ToString("yyyy-MM-dd") & " 23:59:59")
            Else
                buff = String.Format("'{0}'", (New SmartDate(param)).ToString("yyyy-MM-dd"))
            End If
        ElseIf _ftype.MatchesRegExp("SPN", True) Then
            Dim sp As Integer = (New SmartPeriod(param)).DBValue
            Return Nz(sp.ToString, 0.ToString)
        ElseIf _ftype.Contains(STR_SP) Then
            buff = String.Format("'{0}'", (New SmartPeriod(param)).DBValue.ToString)
        ElseIf Not _ftype.MatchesRegExp("^N", True) Then
            buff = "'" & QuoteLiteral(param) & "'"
        Else
            buff = Nz(param, "0")
            Dim number As Decimal
            ' N-type values are parsed with the invariant culture, accepting thousands separators
            ' and exponents. "1,234.5" becomes "1234.5", and a non-number stops with a business
            ' rule error naming the field.
            If Not Decimal.TryParse(buff, NumberStyles.Number Or NumberStyles.AllowExponent, CultureInfo.InvariantCulture, number) Then
                ExceptionThower.BusinessRuleStop("Value '{0}' is not a number for field '{1}'", buff, _Code)
            End If
            buff = number.ToString(CultureInfo.InvariantCulture)
        End If

        Return buff
    End Function

    ''' <summary>
    ''' Existing doubled quotes are first collapsed and then every quote is doubled, so "it's" and
    ''' "it''s" both become "it''s" instead of being doubled twice.
    ''' </summary>
    Private Shared Function QuoteLiteral(ByVal value As String) As String
        If String.IsNullOrEmpty(value) Then Return String.Empty
        Return value.Replace("''", "'").Replace("'", "''")
    End Function

    ''' <summary>
    ''' Handles filters starting with "&lt;&lt;". The rest is split on "," or "|", and each piece
    ''' becomes a BETWEEN, LIKE or equality term. For an N field, "&lt;&lt;1..5,9" yields "((col
    ''' BETWEEN 1 AND 5) OR (col = 9))".
    ''' </summary>
    Private Function MyWhereClauseMultiRange(ByVal filter As String) As String
        If Not filter.MatchesRegExp("^<<", True) Then
            Return String.Empty
        End If

        Dim flt As String = Regex.Replace(filter, "^<<", String.Empty)

        'Array breaking down by "," OR "|"
        Dim values() As String = flt.Split(New Char() {","c, "|"c})
        Dim container As New List(Of String)
        For Each value As String In values

            ' The range test comes first, so any piece containing ".." is read as a range even if
            ' it also starts with a wildcard prefix.
            If value.MatchesRegExp("\.\.", True) Then
                ' The greedy lookahead match takes everything before the last "..", and the
                ' lookbehind takes everything after the first "..", so "1..5" splits into "1" and
                ' "5".
                Dim fromVal As String = Regex.Match(value, ".+(?=[\.]{2})").Value
                Dim toVal As String = Regex.Match(value, "(?<=[\.]{2}).+").Value
                container.Add(
                    String.Format("({0} BETWEEN {1} AND {2})",
                                  FormatMe,
                                  FormatMyParameter(fromVal, False),
                                  FormatMyParameter(toVal, True)))

            ElseIf value.MatchesRegExp("^[\*][=]|^[\^][=]", True) Then
                Dim filterValue As String = Regex.Replace(value, "^[\*][=]|^[\^][=]", String.Empty).Trim()
                'to be sure that effective field type  is text
                If _ftype = String.Empty OrElse _ftype.MatchesRegExp("uni|Strin", True) Then
                    container.Add(
                        String.Format("({0} LIKE {1})",
                                      FormatMe,
                                      FormatMyParameter(filterValue, False)))
                Else
                    ExceptionThower.BusinessRuleStop("Wildcard is not support for field '{0}', type:'{1}'", _Code, _ftype)
                End If

            Else
                container.Add(
                String.Format("({0} = {1})",
                              FormatMe,
                              FormatMyParameter(value, False)))
            End If
        Next

        ' A single term is returned without the outer parentheses. An empty list gives an empty
        ' string, so no condition is added.
        If container.Count > 1 Then
            Return String.Format("({0})", String.Join(" OR ", container.ToArray))
        ElseIf container.Count = 1 Then
            Return container.Item(0)
        Else

            Return String.Empty
        End If
    End Function

    ''' <summary>
    ''' Builds IN or NOT IN from _filterFrom: the prefix and trailing ")" are stripped, items are
    ''' split on "," or "|", each is formatted, and duplicates are removed after formatting.
    ''' "IN(A,B,A)" with no type gives "(col IN ('A','B'))".
    ''' </summary>
    Private Function MyWhereClauseSet() As String

        If Not _filterFrom.MatchesRegExp("^IN\(.+\)|^IN\s\(.+\)|^NOT IN\(.+\)|^NOT IN\s\(.+\)", True) Then
            Return String.Empty
        End If

        Dim buffer As String = Regex.Replace(_filterFrom, "^IN\(|^IN\s\(|^NOT IN\(|^NOT IN\s\(|\)$", String.Empty, RegexOptions.IgnoreCase)
        'Array breaking down by "," OR "|"
        Dim values() As String = buffer.Split(New Char() {","c, "|"c})
        Dim items As IEnumerable(Of String) = (From itm As String In values Select FormatMyParameter(itm)).Distinct
        If _filterFrom.MatchesRegExp("^NOT", True) Then
            Return String.Format("(NOT {0} IN ({1}))", FormatMe, String.Join(",", items.ToArray))
        Else
            Return String.Format("({0} IN ({1}))", FormatMe, String.Join(",", items.ToArray))
        End If

    End Function

    ''' <summary>
    ''' Checks the filter forms in a fixed order: all-rows marker, placeholder substitution,
    ''' multi-range, IN set, comparison operator, wildcard, empty marker, and finally equality or
    ''' BETWEEN. The first form that matches decides the clause.
    ''' </summary>
    Friend Function MyWhereClause() As String
        If isEmpty() Then Return String.Empty

        Dim flt As String = _filterFrom
        Dim fltTo As String = _filterTo

        ' "<ALL>" short-circuits to an always-true condition before any placeholder substitution.
        If flt.MatchesRegExp("^<ALL>", True) Then Return "(1=1)"

        ' Placeholders are replaced with the current user code, the DAG parameter text and the
        ' employee code before any pattern is tested.
        flt = flt.Replace("{UserId}", Context.velvatixContext.CurrentUserCode)
        flt = flt.Replace("{DAG}", velvatix.UsrMan.DAG.GetMyDAGAsParameters)
        flt = flt.Replace("{EmplCode}", Context.velvatixContext.EmplCode())
        'Format multi range
        'All nodes defined in mult range should be unique
        If flt.MatchesRegExp("^<<", True) Then
            Return MyWhereClauseMultiRange(flt)
        End If


        'Format filter in List. Works for NOT IN () too
        If flt.MatchesRegExp("^IN\(.+\)|^IN\s\(.+\)|^NOT IN\(.+\)|^NOT IN\s\(.+\)", True) Then
            Return MyWhereClauseSet()
        End If


        ' Two-character operators come first in the alternation so that "<=5" yields "<=" rather
        ' than "<" with "=5". A leading "<<" was already routed to the multi-range branch above.
        If flt.MatchesRegExp("^<>|^<=|^>=|^<|^>", True) Then
            Dim cond As String = Regex.Match(flt, "^<>|^<=|^>=|^<|^>").Value
            flt = Regex.Replace(flt, "^<>|^<=|^>=|^<|^>", "")
            Return String.Format("({0} {1} {2})", FormatMe, cond, FormatMyParameter(flt))
        End If


        ' Wildcard filters start with "*=" or "^="; the prefix is dropped and the rest is used as
        ' the LIKE operand. They are allowed only for untyped, "uni" or "Strin" fields, and any
        ' other type stops with a business rule error.
        If Regex.IsMatch(flt, "^[\*][=]|^[\^][=]") Then
            Dim filterValue As String = flt
            filterValue = Regex.Replace(filterValue, "^[\*][=]|^[\^][=]", String.Empty).Trim()
            'to be sure that effective field type  is text
            If _ftype = String.Empty OrElse _ftype.MatchesRegExp("uni|Strin", True) Then
                Return String.Format("({0} Like {1})", FormatMe, FormatMyParameter(filterValue))
            End If

            ExceptionThower.BusinessRuleStop("Wildcard is not support for field type:'{0}'", _ftype)
        End If
        'Format filter if empty filter equals "!"
        If flt.TrimEnd.MatchesRegExp("^!$", True) AndAlso (String.IsNullOrEmpty(fltTo.Trim) OrElse fltTo.Trim.MatchesRegExp("^!$", True)) Then

            If _ftype.MatchesRegExp("Guid", True) Then
                Return String.Format("({0} = '00000000-0000-0000-0000-000000000000' OR {0} IS NULL)", FormatMe)
            Else
                Return String.Format("({0} = {1} OR {0} is NULL)", FormatMe, FormatMyParameter(flt))
            End If

        End If

        'Default
        If String.IsNullOrEmpty(fltTo) Then
            Return String.Format("({0} = {1})", FormatMe, FormatMyParameter(flt))

        End If
        Return String.Format("({0} BETWEEN {1} AND {2})", FormatMe, FormatMyParameter(flt), FormatMyParameter(fltTo, True))

    End Function
    Public Overrides Function Equals(ByVal obj As Object) As Boolean
        'pre-saved field, should be compare by Code as PK field.
        If Not TypeOf obj Is Field Then
            Return False
        End If

        ' While either field is unsaved (ID 0) the Code alone identifies it; once both are saved,
        ' Code and ID must both match.
        If _fieldId = 0 OrElse CType(obj, Field)._fieldId = 0 Then
            Return _Code = CType(obj, Field)._Code
        End If

        Return _Code = CType(obj, Field)._Code AndAlso _fieldId = CType(obj, Field)._fieldId

    End Function

    Public Overrides Function ToString() As String
        Return _Code
    End Function

    ''' <summary>
    ''' Fields with no code, and expression fields, produce no SQL here, so every formatting method
    ''' returns empty for them.
    ''' </summary>
    Friend Function isEmpty() As Boolean
        If String.IsNullOrEmpty(_Code) Then
            Return True
        End If

        If isExpression() Then
            Return True
        End If

        Return False
    End Function
    Public Function isExpression() As Boolean

        If Not String.IsNullOrEmpty(_expression) Then
            'only check that it is not noempty string (+valid expr)
            'otherwise it will continue process for regular fields
            Return True
        End If

        If Not String.IsNullOrEmpty(_expression.Trim) Then
            Return True
        End If

        Return False

    End Function

    Public Function isScriptParameters() As Boolean
        ' A code containing "@" followed by letters, digits, commas or underscores is treated as a
        ' script parameter.
        If _Code.MatchesRegExp("[@]{1}[A-Za-z0-9,_]+", True) Then
            Return True
        End If
        Return False
    End Function

    Public Function isAdhoc() As Boolean
        Return isScriptParameters() OrElse isUserDefinedParameter()
    End Function

    Public Function isUserDefinedParameter() As Boolean
        ' User-defined parameters are recognised by a "#name#\" segment in the code.
        If _Code.MatchesRegExp("\#[A-Za-z0-9]*\#\\", True) Then
            Return True
        End If
        Return False
    End Function

    Public Function UDLookup() As String
        ' The greedy match spans from the first "#" to the last, so "#CUST#\X" gives "CUST".
        Return Regex.Match(_Code, "\#.*\#").Value.Replace("#", String.Empty)
    End Function

    ''' <summary>
    ''' The clone keeps the same Code, but its TreeCode moves one level down, for stepping through
    ''' the path one node at a time.
    ''' </summary>
    Public Function MyChild() As Field
        Dim bufField As Field = Me.Clone
        bufField._TreeCode = _TreeCode.Child
        Return bufField
    End Function

    Public Function HasChild() As Boolean
        Return Not String.IsNullOrEmpty(_TreeCode.Trim().Child())
    End Function

    Public ReadOnly Property TreeCode As String
        Get
            Return _TreeCode
        End Get
    End Property

    Public ReadOnly Property MyCode As String
        Get
            ' A leaf containing "*" yields an empty code, which also empties the resource key used
            ' by Description.
            Dim buffCode As String = _Code.Leaf
            If buffCode.Contains("*") Then
                Return String.Empty
            End If
            Return buffCode
        End Get
    End Property

    Friend ReadOnly Property MyParent As String
        Get
            Return _Code.Parent
        End Get
    End Property

    Friend ReadOnly Property MyAlias As String
        Get
            ' The alias is the description with each whitespace run turned into one underscore,
            ' e.g. "Net amount" gives "Net_amount", and it is empty for a blank description.
            If String.IsNullOrEmpty(_descriptn.Trim) Then
                Return String.Empty
            End If
            Return Regex.Replace(_descriptn, "[\s]+", "_")
        End Get
    End Property

    Public ReadOnly Property MyFamily As String
        Get
            Return _Code.Family
        End Get
    End Property

    ''' <summary>
    ''' Joins every broken rule as "name: description" on its own line; the result is empty when the
    ''' field is valid.
    ''' </summary>
    Public Function GetBrokenRuleMessage() As String

        Dim buff As String = String.Empty
        Dim rule As Validation.BrokenRule
        For Each rule In Me.BrokenRulesCollection
            buff = buff & String.Format("{0}: {1}{2}", rule.RuleName, rule.Description, Environment.NewLine)
        Next
        Return buff
    End Function

    Private Shared Function FilterNotEmpty(ByVal Target As Object, ByVal e As Validation.RuleArgs) As Boolean
        Dim target_IN As Field = DirectCast(Target, Field)

        ' The required-value check applies only to fields flagged as filters, so plain columns may
        ' leave FilterFrom empty.
        If Not target_IN._isFilter Then Return True ' field is not a filter. exit the rule evaluation

        Return Validation.CommonRules.StringRequired(Target, e)
    End Function

    Private Shared Function SQLInjectionCheck(ByVal Target As Object, ByVal e As Validation.RuleArgs) As Boolean
        ' The property is read by name, so the same rule serves FilterFrom and FilterTo.
        Dim buffer As String = CallByName(Target, e.PropertyName, CallType.Get).ToString()

        If String.IsNullOrEmpty(buffer) Then
            Return True
        End If

        ' Escaped quote pairs are replaced first, so "it''s" passes while "it's" fails the quote
        ' alternative.
        buffer = Regex.Replace(buffer, "[']{2}", "_")

        If Regex.IsMatch(buffer, UnsafePattern, RegexOptions.IgnoreCase) Then
            e.Description = SatResourceProxy.ResStr("Input parameter contain special character, which is not allowed")
            Return False
        End If

        Return True
    End Function

    Private Sub AddSharedCommonRules()
        ' The required check is registered with priority 0; the injection checks on FilterFrom and
        ' FilterTo use the default priority.
        ValidationRules.AddRule(AddressOf FilterNotEmpty, "FilterFrom", 0)

        ValidationRules.AddRule(AddressOf SQLInjectionCheck, "FilterFrom")

        ValidationRules.AddRule(AddressOf SQLInjectionCheck, "FilterTo")
    End Sub

    Protected Overrides Sub AddBusinessRules()
        AddSharedCommonRules()
        MyBase.AddBusinessRules()
    End Sub

    ''' <summary>
    ''' The clone gets the new ID and is marked new and child, so the next save treats it as a
    ''' separate row.
    ''' </summary>
    Public Function CloneField(newID As Integer) As Field
        Dim buffer As Field = Clone()
        buffer._fieldId = newID
        buffer.MarkNew()
        buffer.MarkAsChild()

        Return buffer

    End Function

    Public Function CloneFilter() As Field
        Dim buffer As Field = Clone()
        ' The filter flag is set before CheckRules, so FilterNotEmpty now applies and an empty
        ' FilterFrom leaves the clone invalid.
        buffer._isFilter = True
        buffer.MarkNew()
        buffer.MarkAsChild()
        buffer.ValidationRules.CheckRules()

        Return buffer

    End Function
    Friend Sub MarkMeAsNew()
        Me.MarkNew()
    End Sub
    Friend Sub IamOld()
        Me.MarkOld()
    End Sub

    ''' <summary>
    ''' Code and TreeCode both get the parent prefix, so family, leaf and join lookups afterwards
    ''' run against the deeper path.
    ''' </summary>
    Friend Sub AddMeToParent(ParentCode As String)
        _Code = ParentCode & "\" & _Code
        _TreeCode = ParentCode & "\" & _TreeCode
    End Sub

    Public Sub New(ByVal agregate As String, ByVal Code As String, ByVal name As String, ByVal FType As String, Optional ByVal isAddin As Boolean = False)
        _Code = Code
        _TreeCode = Code
        _descriptn = name
        _isAddin = isAddin
        _agregate = agregate
        _ftype = FType
        ' Fields built here are marked old, so a later Insert writes them only once something
        ' makes them dirty.
        MarkAsChild()
        MarkOld()
    End Sub

    Public Function CloneDrillDownFilter() As Field
        Dim buffer As Field = Clone()
        ' Same as CloneFilter, but it also sets the forced-AND flag.
        buffer._forcedAND = True
        buffer._isFilter = True
        buffer.MarkNew()
        buffer.MarkAsChild()
        buffer.ValidationRules.CheckRules()

        Return buffer
    End Function

#Region " Factory "
    Friend Shared Function NewField(fieldId As Integer) As Field
        Return New Field(fieldId)
    End Function

    Friend Shared Function GetField(dr As SafeDataReader) As Field
        Return New Field(dr)
    End Function
    ''' <summary>
    ''' Rules are checked right away, so a new field starts with its broken-rule state set.
    ''' </summary>
    Private Sub New(fieldId As Integer)
        _fieldId = fieldId
        ValidationRules.CheckRules()
        MarkAsChild()
    End Sub

    Private Sub New(dr As SafeDataReader)
        MarkAsChild()
        Fetch(dr)
    End Sub

    Private Sub Fetch(dr As SafeDataReader)
        FetchObject(dr)
        MarkOld()
        ValidationRules.CheckRules()
    End Sub

    Private Sub FetchObject(ByVal dr As SafeDataReader)
        _fieldId = dr.GetInt32("QDD_ID")
        _Code = dr.GetString("CODE").Trim
        _TreeCode = _Code
        _descriptn = dr.GetString("DESCRIPTN").Trim



        Dim fieldType As String = dr.GetString("F_TYPE")
        ' F_TYPE is a packed string: five characters of type, two for subfield start and two for
        ' length. Only the digits are kept from each pair, and an empty pair gives 0.
        _ftype = fieldType.Substring(0, 5).Trim
        _subFieldStart = Nz(Regex.Match(fieldType.Substring(5, 2), "[0-9]+").Value.Trim, 0)
        _subFieldLen = Nz(Regex.Match(fieldType.Substring(7, 2), "[0-9]+").Value.Trim, 0)

        _sort = dr.GetString("SORTING").Trim
        _agregate = dr.GetString("AGREGATE").Trim
        _expression = dr.GetString("EXPRESSION").Trim
        _isFilter = dr.GetBoolean("IS_FILTER")
        _filterFrom = dr.GetString("FILTER_FROM").Trim
        _filterTo = dr.GetString("FILTER_TO").Trim
    End Sub

    ''' <summary>
    ''' Only dirty fields are written; afterwards the field is marked old so the same save does not
    ''' write it twice.
    ''' </summary>
    Friend Sub Insert(cn As SqlConnection, parent As QD)
        'save only dirty objects
        If Not IsDirty Then Exit Sub
        ExecuteInsert(cn, parent)
        MarkOld()

    End Sub

    Private Sub ExecuteInsert(cn As SqlConnection, parent As QD)

        Using cm As SqlCommand = cn.CreateCommand
            cm.CommandType = CommandType.StoredProcedure
            cm.CommandText = "velvatix_QDD_InsertUpdate"
            AddInsertParameters(cm, parent)
            cm.ExecuteNonQuery()
        End Using
    End Sub

    Private Sub AddInsertParameters(cm As SqlCommand, parent As QD)

        cm.Parameters.AddWithValue("@DTB", parent._DTB)
        cm.Parameters.AddWithValue("@QD_ID", parent.QdId)
        cm.Parameters.AddWithValue("@QDD_ID", _fieldId)
        cm.Parameters.AddWithValue("@CODE", _Code)
        cm.Parameters.AddWithValue("@DESCRIPTN", _descriptn)

        _ftype = Nz(_ftype, String.Empty)

        ' Rebuilds the packed F_TYPE read by FetchObject: the type fitted to five characters,
        ' followed by start and length as two digits each. Type "N" with start 3 and length 2 ends
        ' in "0302".
        Dim ftype As String = String.Format("{0}{1:00}{2:00}", FitRight(_ftype, 5, " "c), _subFieldStart, _subFieldLen)

        cm.Parameters.AddWithValue("@F_TYPE", ftype)
        cm.Parameters.AddWithValue("@SORTING", _sort)
        cm.Parameters.AddWithValue("@AGREGATE", _agregate)
        cm.Parameters.AddWithValue("@EXPRESSION", _expression)

        cm.Parameters.AddWithValue("@FILTER_FROM", _filterFrom)
        cm.Parameters.AddWithValue("@FILTER_TO", _filterTo)
        cm.Parameters.AddWithValue("@IS_FILTER", _isFilter)
    End Sub

    ''' <summary>
    ''' Update calls the same insert-or-update procedure as Insert, so the two differ only in which
    ''' caller picks them.
    ''' </summary>
    Friend Sub Update(cn As SqlConnection, parent As QD)
        If Not IsDirty Then Exit Sub

        If MyBase.IsDirty Then
            ExecuteUpdate(cn, parent)
            MarkOld()
        End If
    End Sub

    Private Sub ExecuteUpdate(cn As SqlConnection, parent As QD)

        Using cm As SqlCommand = cn.CreateCommand
            cm.CommandType = CommandType.StoredProcedure
            cm.CommandText = "velvatix_QDD_InsertUpdate"
            AddInsertParameters(cm, parent)
            cm.ExecuteNonQuery()
        End Using
    End Sub

    Friend Sub DeleteSelf(cn As SqlConnection, parent As QD)

        ' Clean fields and never-saved fields are skipped. After the delete the field is marked
        ' new, so saving it again would insert it.
        If Not IsDirty Then Exit Sub

        If IsNew Then
            Exit Sub
        End If

        ExecuteDelete(cn, parent)
        MarkNew()

    End Sub

    Private Sub ExecuteDelete(cn As SqlConnection, parent As QD)
        Using cm As SqlCommand = cn.CreateCommand
            cm.CommandType = CommandType.StoredProcedure
            cm.CommandText = "velvatix_QDD_Delete"
            cm.Parameters.AddWithValue("@DTB", parent._DTB)
            cm.Parameters.AddWithValue("@QD_ID", parent.QdId)
            cm.Parameters.AddWithValue("@QDD_ID", _fieldId)
            cm.ExecuteNonQuery()
        End Using
    End Sub

#End Region 'Factory

    Public Sub InvalidateCache() Implements IInfo.InvalidateCache
    End Sub

End Class
End Namespace
