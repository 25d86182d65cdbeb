' Shows any object's properties in a modal property grid, recoloured from the current global
' Krypton palette so the grid matches the active theme.
Imports ComponentFactory.Krypton.Toolkit

Public Class PropertiesDialog
    Public Shared Sub ShowPropertiesOf(ByRef _object As Object)
        ' Uses "Properties" as the window title.
        Call ShowPropertiesOf(_object, "Properties")
    End Sub

    Public Shared Sub ShowPropertiesOf(ByRef _object As Object, ByVal Header As String)
        ' A null object opens no dialog.
        If _object Is Nothing Then Exit Sub
        Dim p As New PropertiesDialog
        p.Text = Header
        ' Edits made in the grid are applied to the passed object itself.
        p.PropertyGrid1.SelectedObject = _object

        'ar schimba temele:
        p.PropertyGrid1.BackColor = KryptonManager.CurrentGlobalPalette.GetBackColor1(PaletteBackStyle.ButtonStandalone, PaletteState.Normal)

        ' The help pane uses standalone button text and background colours.
        p.PropertyGrid1.HelpForeColor = KryptonManager.CurrentGlobalPalette.GetContentShortTextColor1(PaletteContentStyle.ButtonStandalone, PaletteState.Normal)
        p.PropertyGrid1.HelpBackColor = KryptonManager.CurrentGlobalPalette.GetBackColor1(PaletteBackStyle.ButtonStandalone, PaletteState.Normal)

        ' The commands pane takes its text and link colours from the ButtonList style.
        p.PropertyGrid1.CommandsForeColor = KryptonManager.CurrentGlobalPalette.GetContentShortTextColor1(PaletteContentStyle.ButtonList, PaletteState.Normal)
        p.PropertyGrid1.CommandsLinkColor = KryptonManager.CurrentGlobalPalette.GetContentLongTextColor1(PaletteContentStyle.ButtonList, PaletteState.LinkNotVisitedOverride)
        p.PropertyGrid1.CommandsDisabledLinkColor = KryptonManager.CurrentGlobalPalette.GetContentLongTextColor1(PaletteContentStyle.ButtonList, PaletteState.Disabled)

        p.PropertyGrid1.LineColor = KryptonManager.CurrentGlobalPalette.GetBackColor1(PaletteBackStyle.ButtonStandalone, PaletteState.Normal)
        p.PropertyGrid1.CategoryForeColor = KryptonManager.CurrentGlobalPalette.GetContentShortTextColor1(PaletteContentStyle.ButtonMDICaption, PaletteState.Normal)

        ' ShowDialog blocks until closed and leaves the form undisposed, so Dispose follows.
        p.ShowDialog()
        p.Dispose()
    End Sub
End Class
