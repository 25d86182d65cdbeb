<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FolderLink
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.FolderKLink = New ComponentFactory.Krypton.Toolkit.KryptonLinkLabel()
        Me.SuspendLayout()
        '
        'FolderKLink
        '
        Me.FolderKLink.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FolderKLink.Location = New System.Drawing.Point(0, 0)
        Me.FolderKLink.Name = "FolderKLink"
        Me.FolderKLink.Size = New System.Drawing.Size(20, 22)
        Me.FolderKLink.TabIndex = 0
        Me.FolderKLink.Text = "..."
        Me.FolderKLink.UseMnemonic = False
        Me.FolderKLink.Values.ExtraText = ""
        Me.FolderKLink.Values.Image = Nothing
        Me.FolderKLink.Values.Text = "..."
        '
        'FolderLink
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.BackColor = System.Drawing.Color.Transparent
        Me.Controls.Add(Me.FolderKLink)
        Me.Name = "FolderLink"
        Me.Size = New System.Drawing.Size(20, 22)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents FolderKLink As ComponentFactory.Krypton.Toolkit.KryptonLinkLabel

End Class
