Imports ComponentFactory.Krypton.Toolkit

''' <summary>
''' Asks the user to confirm a formatted message: OK goes on, Cancel stops.
''' </summary>
Public Class ConfirmDialog
    Inherits KryptonForm

    ''' <summary>
    ''' The label grows to fit the message text, but the 360 by 90 client size set in the
    ''' constructor does not change with it.
    ''' </summary>
    Friend ReadOnly MessageLabel As New KryptonLabel With {.Location = New Drawing.Point(12, 15), .AutoSize = True}

    Private Sub New(ByVal message As String)
        Text = Helper.SatResourceProxy.ResStr("Confirm")
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterParent
        MaximizeBox = False
        MinimizeBox = False
        ShowInTaskbar = False
        ClientSize = New Drawing.Size(360, 90)
        MessageLabel.Values.Text = message
        ' Because each button carries a DialogResult, a click closes the modal form with that
        ' result and needs no click handler.
        Dim ok As New KryptonButton With {.Text = "OK", .DialogResult = DialogResult.OK, .Location = New Drawing.Point(180, 55), .Size = New Drawing.Size(80, 25)}
        Dim cancel As New KryptonButton With {.Text = Helper.SatResourceProxy.ResStr("Cancel"), .DialogResult = DialogResult.Cancel, .Location = New Drawing.Point(268, 55), .Size = New Drawing.Size(80, 25)}
        Controls.AddRange(New Control() {MessageLabel, ok, cancel})
        ' Enter maps to OK and Escape to Cancel; closing from the title bar also gives Cancel.
        AcceptButton = ok
        CancelButton = cancel
    End Sub

    ''' <summary>
    ''' Fills the format as String.Format does, so "Delete {0}?" with "Item 7" shows "Delete Item
    ''' 7?"; a placeholder without an argument throws before any dialog appears.
    ''' </summary>
    Public Shared Function Confirm(ByVal format As String, ByVal ParamArray args() As Object) As DialogResult
        ' Using disposes the form after ShowDialog returns, because closing a modal form only
        ' hides it.
        Using dialog As New ConfirmDialog(String.Format(format, args))
            Return dialog.ShowDialog()
        End Using
    End Function

End Class
