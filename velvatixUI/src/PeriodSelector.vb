Imports System.Text.RegularExpressions

''' <summary>
''' A modal period picker. It starts from the ledger period "yyyy/ppp" in the text it is given
''' (else from this year and month) and returns the picked period in that form, or the text
''' unchanged when the user cancels.
''' </summary>
Public Class PeriodSelector
    Inherits Form

    Friend ReadOnly YearUpDown As New NumericUpDown With {.Minimum = 1000, .Maximum = 9999, .Location = New Point(12, 12), .Width = 70}
    Friend ReadOnly PeriodUpDown As New NumericUpDown With {.Minimum = 1, .Maximum = 999, .Location = New Point(90, 12), .Width = 60}

    Private Sub New(ByVal year As Integer, ByVal period As Integer)
        Text = Helper.SatResourceProxy.ResStr("PeriodSelector")
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterParent
        MinimizeBox = False
        MaximizeBox = False
        ShowInTaskbar = False
        YearUpDown.Value = year
        PeriodUpDown.Value = period
        Dim ok As New Button With {.Text = Helper.SatResourceProxy.ResStr("OK"), .DialogResult = DialogResult.OK, .Location = New Point(12, 44), .Width = 66}
        Dim cancel As New Button With {.Text = Helper.SatResourceProxy.ResStr("Cancel"), .DialogResult = DialogResult.Cancel, .Location = New Point(84, 44), .Width = 66}
        AcceptButton = ok
        CancelButton = cancel
        Controls.AddRange(New Control() {YearUpDown, PeriodUpDown, ok, cancel})
        ClientSize = New Size(162, 80)
    End Sub

    Public Shared Function SelectValue(ByVal current As String) As String
        Dim year As Integer = Today.Year
        Dim period As Integer = Today.Month
        Dim given As Match = Regex.Match(If(current, String.Empty).Trim, "^([1-9][0-9]{3})/([0-9]{3})$")
        If given.Success AndAlso CInt(given.Groups(2).Value) > 0 Then
            year = CInt(given.Groups(1).Value)
            period = CInt(given.Groups(2).Value)
        End If
        Using picker As New PeriodSelector(year, period)
            If picker.ShowDialog() <> DialogResult.OK Then Return current
            Return String.Format("{0:0000}/{1:000}", picker.YearUpDown.Value, picker.PeriodUpDown.Value)
        End Using
    End Function

End Class
