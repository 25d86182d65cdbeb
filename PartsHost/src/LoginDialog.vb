Imports velvatix.UsrMan

''' <summary>
''' Asks for the user id and password and logs in through velvatixPrincipal.Login; a refusal is
''' shown and the dialog stays open.
''' </summary>
Public Class LoginDialog
    Inherits Form

    ''' <summary>
    ''' Friend so that tests can fill the boxes and read the message; at login the user id is
    ''' trimmed but the password is passed as typed.
    ''' </summary>
    Friend ReadOnly UserText As New TextBox With {.Location = New Point(110, 15), .Width = 160, .Name = "UserText"}
    Friend ReadOnly PasswordText As New TextBox With {.Location = New Point(110, 45), .Width = 160, .UseSystemPasswordChar = True, .Name = "PasswordText"}
    Friend ReadOnly MessageLabel As New Label With {.Location = New Point(15, 75), .Size = New Size(260, 35), .ForeColor = Color.DarkRed}
    Private WithEvents OkButton As New Button With {.Text = "OK", .Location = New Point(110, 115), .Width = 75}
    ''' <summary>
    ''' Its DialogResult of Cancel closes the modal dialog with Cancel without a handler, so Main's
    ''' check for OK fails and the program ends.
    ''' </summary>
    Private ReadOnly CancelButton_ As New Button With {.Text = "Cancel", .Location = New Point(195, 115), .Width = 75, .DialogResult = DialogResult.Cancel}

    Public Sub New()
        Text = "velvatix"
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterScreen
        MaximizeBox = False
        MinimizeBox = False
        ClientSize = New Size(290, 150)
        Controls.AddRange(New Control() {New Label With {.Text = "User", .Location = New Point(15, 18), .AutoSize = True}, UserText,
                                         New Label With {.Text = "Password", .Location = New Point(15, 48), .AutoSize = True}, PasswordText,
                                         MessageLabel, OkButton, CancelButton_})
        ' With these two set, Enter clicks OK and Escape clicks the cancel button.
        AcceptButton = OkButton
        CancelButton = CancelButton_
    End Sub

    Private Sub OkButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles OkButton.Click
        Try
            ' Setting DialogResult to OK closes the modal dialog; every other outcome leaves it
            ' open for another try.
            If velvatixPrincipal.Login(UserText.Text.Trim, PasswordText.Text) Then
                DialogResult = DialogResult.OK
            Else
                ' A refusal clears only the password box and keeps the user id for the next
                ' attempt.
                MessageLabel.Text = Helper.SatResourceProxy.ResStr("Wrong user or password")
                PasswordText.Clear()
            End If
        Catch ex As Exception
            ' An exception from Login is shown in the label instead of leaving the click handler,
            ' and the dialog stays open.
            MessageLabel.Text = ex.Message
        End Try
    End Sub

End Class
