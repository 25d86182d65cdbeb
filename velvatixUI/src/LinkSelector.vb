Imports velvatix.Helper

''' <summary>
''' The lookup list of a link source: the user picks a code by double-click or Enter.
''' </summary>
Public Class LinkSelector
    Inherits Form

    ''' <summary>
    ''' Each item gets one row, with the code in the first column and the description in the second.
    ''' With MultiSelect off, SelectedItems(0) is the row the user picked, and HideSelection off
    ''' keeps the preselected row highlighted.
    ''' </summary>
    Friend WithEvents List As New ListView With {.Dock = DockStyle.Fill, .View = View.Details, .FullRowSelect = True, .MultiSelect = False, .HideSelection = False}

    Private Sub New(ByVal items As IEnumerable(Of IInfo), ByVal current As String, ByVal prompt As String)
        Text = If(String.IsNullOrEmpty(prompt), SatResourceProxy.ResStr("Select"), prompt)
        StartPosition = FormStartPosition.CenterParent
        ShowInTaskbar = False
        MinimizeBox = False
        KeyPreview = True
        Size = New Drawing.Size(420, 360)
        List.Columns.Add(SatResourceProxy.ResStr("Code"), 100)
        List.Columns.Add(SatResourceProxy.ResStr("Description"), 280)
        For Each info As IInfo In items
            Dim row As ListViewItem = List.Items.Add(info.Code)
            row.SubItems.Add(info.Description)
            ' The Tag keeps the original item, so SelectValue returns its own Code and Description
            ' rather than the text in the row.
            row.Tag = info
            ' Preselecting the row of the current code lets Enter accept the code unchanged.
            If info.Code = current Then row.Selected = True
        Next
        Controls.Add(List)
    End Sub

    ''' <summary>
    ''' Shows the codes; True with the picked code and description, False when cancelled.
    ''' </summary>
    Public Shared Function SelectValue(ByVal items As IEnumerable(Of IInfo), ByRef code As String, ByRef description As String, ByVal prompt As String) As Boolean
        ' code is passed in as the value to preselect and, ByRef, receives the picked code.
        Using selector As New LinkSelector(items, code, prompt)
            ' Both a cancelled dialog and an empty selection return False, and code and
            ' description keep the values the caller passed.
            If selector.ShowDialog() <> DialogResult.OK OrElse selector.List.SelectedItems.Count = 0 Then Return False
            Dim picked As IInfo = CType(selector.List.SelectedItems(0).Tag, IInfo)
            code = picked.Code
            description = picked.Description
            Return True
        End Using
    End Function

    Private Sub List_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles List.DoubleClick
        If List.SelectedItems.Count > 0 Then DialogResult = DialogResult.OK
    End Sub

    Private Sub LinkSelector_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyDown
        ' KeyPreview lets the form see Enter and Escape before the list does. Setting DialogResult
        ' closes the modal form and hands the result to SelectValue.
        If e.KeyCode = Keys.Enter AndAlso List.SelectedItems.Count > 0 Then DialogResult = DialogResult.OK
        If e.KeyCode = Keys.Escape Then DialogResult = DialogResult.Cancel
    End Sub

End Class
