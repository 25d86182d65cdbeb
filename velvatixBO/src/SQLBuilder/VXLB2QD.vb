Imports System.Text.RegularExpressions
Imports System.Collections.Generic
Imports velvatix.Helper
Imports velvatix.Helper.Context

Namespace SQLBuilder

    ''' <summary>
    ''' Formula-to-query converter that overrides how the database, ledger and table codes are read
    ''' from the formula text. It resolves codes through a name map as well as through parameters.
    ''' </summary>
    Public Class VXLB2QD
        Inherits SMLK2QD

        ''' <summary>
        ''' Maps codes found in the formula to values; it is consulted when a code is not a {P}
        ''' parameter, so callers fill it before parameters are resolved.
        ''' </summary>
        Public _myNames As Dictionary(Of String, String)

        Public Sub New(ByVal pFormularText As String)
            MyBase.New(pFormularText)
            _myNames = New Dictionary(Of String, String)
        End Sub

        Protected Overrides Function GetDatabaseCode() As String
            ' Takes the text after "0," plus one digit and a comma, up to the next comma; for
            ' example, "0,3,DEMO,GL" yields DEMO.
            Dim regExpression As String = "(?<=0\,[0-9]\,)[^\,]+"
            Return Regex.Match(_formularText, regExpression).Value
        End Function

        Protected Overrides Function GetLedgerCode() As String
            ' Takes the F= value of the filter whose key is /LA/Ldg; for example,
            ' ",F=L1,K=/LA/Ldg" yields L1.
            Dim regExpression As String = "(?<=F\=)[^\,]+(?=\,K\=\/LA\/Ldg)" 'ledger
            Return Regex.Match(_formularText, regExpression).Value
        End Function

        Protected Overrides Function GetTable() As String
            ' Takes the code that follows the database segment, where the digit must be 1 to 9;
            ' for example, "0,3,DEMO,GL_T" yields GL_T.
            Dim regExpression As String = "(?<=0\,[1-9]\,[^\,]+\,)[_A-Z0-9]{1,}" 'table
            Return Regex.Match(_formularText, regExpression).Value
        End Function

        Protected Overrides Sub FillParameters(ByRef pQD As QD)
            ' Each code is resolved in this order: a {P} marker is looked up in the parameters by
            ' the text after it, then a _myNames entry, then the current context default. Filter
            ' bounds use only the first two steps and otherwise stay as written.
            If pQD Is Nothing Then Exit Sub
            'analytical database
            If _database.StartsWith("{P}") Then
                _databaseValue = _parameters(_database.Replace("{P}", String.Empty))
            ElseIf _myNames.ContainsKey(_database) Then
                _databaseValue = _myNames(_database)
            Else
                _databaseValue = velvatixContext.CurrentBECode()
            End If

            'ledger database
            If _ledger.StartsWith("{P}") Then
                _ledgerValue = _parameters(_ledger.Replace("{P}", String.Empty))
            ElseIf _myNames.ContainsKey(_ledger) Then
                _ledgerValue = _myNames(_ledger)
            Else
                _ledgerValue = velvatixContext.CurrentLDG()
            End If

            Dim x As Field
            For Each x In pQD.Filters
                If x.FilterFrom.StartsWith("{P}") Then
                    x.FilterFrom = _parameters(x.FilterFrom.Replace("{P}", String.Empty))
                ElseIf _myNames.ContainsKey(x.FilterFrom) Then
                    x.FilterFrom = _myNames(x.FilterFrom)
                End If

                If x.FilterTo.StartsWith("{P}") Then
                    x.FilterTo = _parameters(x.FilterTo.Replace("{P}", String.Empty))
                ElseIf _myNames.ContainsKey(x.FilterTo) Then
                    x.FilterTo = _myNames(x.FilterTo)
                End If
            Next
        End Sub
    End Class
End Namespace
