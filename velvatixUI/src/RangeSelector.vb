Imports ComponentFactory.Krypton.Toolkit
Imports velvatix.Helper

''' <summary>
''' A modal picker of a range of codes of a link source: From and To, each typed or picked from
''' the source's list ("Period": ledger periods through the period picker).
''' </summary>
Public Class RangeSelector
    Inherits KryptonForm

    Friend ReadOnly FromTextBox As New KryptonTextBox With {.Location = New Drawing.Point(60, 12), .Width = 120}
    Friend ReadOnly ToTextBox As New KryptonTextBox With {.Location = New Drawing.Point(60, 42), .Width = 120}
    Private ReadOnly _code As String

    Private Sub New(ByVal code As String, ByVal fromValue As String, ByVal toValue As String, ByVal prompt As String)
        _code = code
        Text = If(String.IsNullOrEmpty(prompt), SatResourceProxy.ResStr("Select"), prompt)
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterParent
        MaximizeBox = False
        MinimizeBox = False
        ShowInTaskbar = False
        ClientSize = New Drawing.Size(260, 110)
        FromTextBox.Text = fromValue
        ToTextBox.Text = toValue
        Dim ok As New KryptonButton With {.Text = "OK", .DialogResult = DialogResult.OK, .Location = New Drawing.Point(90, 75), .Size = New Drawing.Size(75, 25)}
        Dim cancel As New KryptonButton With {.Text = SatResourceProxy.ResStr("Cancel"), .DialogResult = DialogResult.Cancel, .Location = New Drawing.Point(172, 75), .Size = New Drawing.Size(75, 25)}
        Controls.AddRange(New Control() {Caption("From", 15), FromTextBox, PickButton(FromTextBox), Caption("To", 45), ToTextBox, PickButton(ToTextBox), ok, cancel})
        AcceptButton = ok
        CancelButton = cancel
    End Sub

    Private Shared Function Caption(ByVal key As String, ByVal top As Integer) As KryptonLabel
        Dim label As New KryptonLabel With {.Location = New Drawing.Point(10, top), .AutoSize = True}
        label.Values.Text = SatResourceProxy.ResStr(key)
        Return label
    End Function

    Private Function PickButton(ByVal box As KryptonTextBox) As KryptonButton
        Dim button As New KryptonButton With {.Text = "...", .Location = New Drawing.Point(box.Right + 4, box.Top), .Size = New Drawing.Size(30, 23)}
        AddHandler button.Click, Sub() box.Text = Pick(box.Text)
        Return button
    End Function

    Private Function Pick(ByVal current As String) As String
        If _code = "Period" Then Return PeriodSelector.SelectValue(current)
        Dim code As String = current
        LinkSelector.SelectValue(BO.LinkSourceInfoList.GetLinkSourceInfoList(_code).Cast(Of IInfo), code, Nothing, Text)
        Return code
    End Function

    ''' <summary>
    ''' Asks for the range; on OK the From and To boxes' texts come back in fromValue and toValue.
    ''' The dialog starts from the range given, or from start when fromValue is empty.
    ''' </summary>
    Public Shared Function SelectRange(ByVal code As String, ByRef fromValue As String, ByRef toValue As String, ByVal prompt As String, ByVal start As String) As Boolean
        Using selector As New RangeSelector(code, If(String.IsNullOrEmpty(fromValue), start, fromValue), toValue, prompt)
            If selector.ShowDialog() <> DialogResult.OK Then Return False
            fromValue = selector.FromTextBox.Text
            toValue = selector.ToTextBox.Text
            Return True
        End Using
    End Function

End Class
