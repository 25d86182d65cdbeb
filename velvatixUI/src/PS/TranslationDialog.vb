' On load, sets the dialog's icon, localizes its controls and gives OrgTextBox the initial focus.
Imports velvatix.Helper

Namespace PS
Public Class TranslationDialog

    Private Sub TranslationDialog_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Skips this setup when the form runs in the designer.
        If Me.DesignMode Then Return
        Me.Icon = SatResourceProxy.ResIco("icoQuestion")
        Localization.Localize(Me)
        Me.OrgTextBox.Select()
    End Sub
End Class
End Namespace
