<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CalendarLink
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
        Me.DateLink = New ComponentFactory.Krypton.Toolkit.KryptonLinkLabel()
        Me.SuspendLayout()
        '
        'DateLink
        '
        Me.DateLink.AutoSize = False
        Me.DateLink.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DateLink.Location = New System.Drawing.Point(0, 0)
        Me.DateLink.Name = "DateLink"
        Me.DateLink.Size = New System.Drawing.Size(20, 20)
        Me.DateLink.TabIndex = 0
        Me.DateLink.Text = "..."
        Me.DateLink.UseMnemonic = False
        Me.DateLink.Values.ExtraText = ""
        Me.DateLink.Values.Image = Nothing
        Me.DateLink.Values.Text = "..."
        '
        'CalendarLink
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Transparent
        Me.Controls.Add(Me.DateLink)
        Me.Name = "CalendarLink"
        Me.Size = New System.Drawing.Size(20, 20)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents DateLink As ComponentFactory.Krypton.Toolkit.KryptonLinkLabel

End Class
