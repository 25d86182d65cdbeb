Imports System.Windows.Forms
Imports ComponentFactory.Krypton.Toolkit
Imports velvatix.BO.FA
Imports velvatix.UI

''' <summary>
''' The Dispose Assets dialog: Run saves the accounts and analysis codes as the ledger's template
''' and closes with OK only for a valid profile.
''' </summary>
<Collection("Database")>
Public Class DisposeAssetTests

    ''' <summary>
    ''' Setting Text changes only the control; WriteValue pushes it through the box's "Text" binding
    ''' into the bound profile at once, so Run checks the new value without waiting for focus to
    ''' leave the box. The box must have a Text binding.
    ''' </summary>
    Private Shared Sub Type(ByVal box As KryptonTextBox, ByVal text As String)
        box.Text = text
        box.DataBindings("Text").WriteValue()
    End Sub

    <Fact>
    Public Sub RunSavesTheTemplateAndClosesOnlyForAValidProfile()
        Assert.True(LoginAs("USR", "velvatix"))
        Using dialog As New DisposeAsset(Nothing)
            dialog.Show()
            Type(dialog.PlDisposalAccountKryptonTextBox, "700200")
            Type(dialog.DisposalSuspenseAccountKryptonTextBox, "800900")
            Type(dialog.TreferenceKryptonTextBox, "DISP-1")
            ' The accounts and a reference alone do not make a valid profile, so Run is expected
            ' to leave the dialog open with the status message shown.
            dialog.btnRun.PerformClick()
            Assert.True(dialog.Visible)
            Assert.Equal("Please provide correct data in order to run Asset Disposal", dialog.StatusLabel.Text)
            ' The label caption is taken as shown on screen, checked here while the dialog is
            ' still open.
            Assert.Equal("Gain or loss on disposal", dialog.PlDisposalAccountLabel1.Text)
            ' A From period later than the To period is expected to be refused as well, so the
            ' second Run still leaves the dialog visible.
            Type(dialog.TransDateKryptonTextBox, "2026-12-15")
            Type(dialog.DisposalPeriodFromKryptonTextBox, "2026/012")
            Type(dialog.DisposalPeriodToKryptonTextBox, "2026/011")
            dialog.btnRun.PerformClick()
            Assert.True(dialog.Visible)
            ' With To equal to From the range is valid, and only then does Run close the dialog
            ' with OK.
            Type(dialog.DisposalPeriodToKryptonTextBox, "2026/012")
            dialog.btnRun.PerformClick()
            Assert.Equal(DialogResult.OK, dialog.DialogResult)
        End Using
        ' The saved template keeps both accounts but comes back with an empty reference, so the
        ' reference typed in the dialog is not stored as part of the template.
        Dim template As DI = DI.GetDITemplate("***")
        Assert.Equal("700200", template.PlDisposalAccount)
        Assert.Equal("800900", template.DisposalSuspenseAccount)
        Assert.Equal(String.Empty, template.Treference)
        ' A dialog built with Nothing starts from the stored template, which is why the suspense
        ' account saved by the first dialog shows again.
        Using dialog As New DisposeAsset(Nothing)
            dialog.Show()
            Assert.Equal("800900", dialog.DisposalSuspenseAccountKryptonTextBox.Text)
        End Using
        ' Logging out leaves no signed-in user behind for the next test that shares the database.
        velvatix.UsrMan.velvatixPrincipal.Logout()
    End Sub

    <Fact>
    Public Sub F7RunsWithTheBoxBeingTyped()
        Assert.True(LoginAs("USR", "velvatix"))
        ' The profile is filled in code and handed to the dialog, so it is valid before anything
        ' is typed.
        Dim profile As DI = DI.GetDITemplate("***")
        profile.PlDisposalAccount = "700200"
        profile.DisposalSuspenseAccount = "800900"
        profile.TransDate = "2026-12-15"
        profile.DisposalPeriodFrom = "2026/001"
        profile.DisposalPeriodTo = "2026/002"
        Using dialog As New DisposeAsset(profile)
            dialog.Show()
            ' Text is set with no WriteValue, so the binding has not seen it; the DISP-2 check
            ' below needs F7 to commit the pending edit before it runs.
            dialog.TreferenceKryptonTextBox.Text = "DISP-2"
            ' Raise calls the dialog's protected OnKeyDown, as a real F7 press would reach it.
            Raise(dialog, "OnKeyDown", New KeyEventArgs(Keys.F7))
            Assert.Equal(DialogResult.OK, dialog.DialogResult)
            Assert.Equal("DISP-2", dialog._disposalProfile.Treference)
        End Using
        velvatix.UsrMan.velvatixPrincipal.Logout()
    End Sub

    <Fact>
    Public Sub ThePeriodRangeComesBackFromItsLookup()
        Assert.True(LoginAs("USR", "velvatix"))
        Using dialog As New DisposeAsset(Nothing)
            dialog.Show()
            ' The range lookup opens modally and blocks the F5 call, so its answer is registered
            ' first and a timer fills both ends and accepts the lookup.
            WhenShown(Of RangeSelector)(Sub(d)
                                            d.FromTextBox.Text = "2026/003"
                                            d.ToTextBox.Text = "2026/005"
                                            d.DialogResult = DialogResult.OK
                                        End Sub)
            ' F5 on the From box opens the lookup, and its result fills both the From and To
            ' boxes.
            Raise(dialog.DisposalPeriodFromKryptonTextBox, "OnKeyDown", New KeyEventArgs(Keys.F5))
            Assert.Equal("2026/003", dialog.DisposalPeriodFromKryptonTextBox.Text)
            Assert.Equal("2026/005", dialog.DisposalPeriodToKryptonTextBox.Text)
        End Using
        velvatix.UsrMan.velvatixPrincipal.Logout()
    End Sub

End Class
