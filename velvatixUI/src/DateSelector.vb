''' <summary>
''' A modal date picker. It starts from the date in the text it is given and returns the picked
''' date as short-date text, or the text unchanged when the user cancels.
''' </summary>
Public Class DateSelector
    Inherits Form

    Private WithEvents Calendar As New MonthCalendar With {.MaxSelectionCount = 1, .Dock = DockStyle.Fill}

    Private Sub New(ByVal current As Date)
        Text = Helper.SatResourceProxy.ResStr("DateSelector")
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterParent
        MinimizeBox = False
        MaximizeBox = False
        ShowInTaskbar = False
        KeyPreview = True
        Calendar.SetDate(current)
        Controls.Add(Calendar)
        ClientSize = Calendar.Size
    End Sub

    Public Shared Function SelectValue(ByVal current As String) As String
        Dim start As Date
        If Not Date.TryParse(current, start) Then start = Today
        Using picker As New DateSelector(start)
            If picker.ShowDialog() <> DialogResult.OK Then Return current
            Return picker.Calendar.SelectionStart.ToShortDateString
        End Using
    End Function

    Private Sub Calendar_DateSelected(ByVal sender As Object, ByVal e As DateRangeEventArgs) Handles Calendar.DateSelected
        DialogResult = DialogResult.OK
    End Sub

    Private Sub DateSelector_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Enter Then DialogResult = DialogResult.OK
        If e.KeyCode = Keys.Escape Then DialogResult = DialogResult.Cancel
    End Sub

End Class
