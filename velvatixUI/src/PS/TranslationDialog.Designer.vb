Namespace PS
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TranslationDialog
    Inherits ComponentFactory.Krypton.Toolkit.KryptonForm

    'Form overrides dispose to clean up the component list.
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
        Me.KryptonPanel1 = New ComponentFactory.Krypton.Toolkit.KryptonPanel
        Me.EnglishTextBox = New ComponentFactory.Krypton.Toolkit.KryptonTextBox
        Me.EnglishLabel = New ComponentFactory.Krypton.Toolkit.KryptonLabel
        Me.OriginalLabel = New ComponentFactory.Krypton.Toolkit.KryptonLabel
        Me.OrgTextBox = New ComponentFactory.Krypton.Toolkit.KryptonTextBox
        Me.btnCancel = New ComponentFactory.Krypton.Toolkit.KryptonButton
        Me.btnOK = New ComponentFactory.Krypton.Toolkit.KryptonButton
        Me.VietnameseLabel1 = New ComponentFactory.Krypton.Toolkit.KryptonLabel
        Me.VietnameseTextBox = New ComponentFactory.Krypton.Toolkit.KryptonTextBox
        Me.RussianLabel2 = New ComponentFactory.Krypton.Toolkit.KryptonLabel
        Me.RussianTextBox = New ComponentFactory.Krypton.Toolkit.KryptonTextBox
        Me.Language4Label3 = New ComponentFactory.Krypton.Toolkit.KryptonLabel
        Me.Translation4TextBox = New ComponentFactory.Krypton.Toolkit.KryptonTextBox
        Me.Language5Label = New ComponentFactory.Krypton.Toolkit.KryptonLabel
        Me.Translation5TextBox = New ComponentFactory.Krypton.Toolkit.KryptonTextBox
        CType(Me.KryptonPanel1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.KryptonPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'KryptonPanel1
        '
        Me.KryptonPanel1.Controls.Add(Me.Translation5TextBox)
        Me.KryptonPanel1.Controls.Add(Me.Language5Label)
        Me.KryptonPanel1.Controls.Add(Me.Translation4TextBox)
        Me.KryptonPanel1.Controls.Add(Me.Language4Label3)
        Me.KryptonPanel1.Controls.Add(Me.RussianTextBox)
        Me.KryptonPanel1.Controls.Add(Me.RussianLabel2)
        Me.KryptonPanel1.Controls.Add(Me.VietnameseTextBox)
        Me.KryptonPanel1.Controls.Add(Me.VietnameseLabel1)
        Me.KryptonPanel1.Controls.Add(Me.EnglishTextBox)
        Me.KryptonPanel1.Controls.Add(Me.EnglishLabel)
        Me.KryptonPanel1.Controls.Add(Me.OriginalLabel)
        Me.KryptonPanel1.Controls.Add(Me.OrgTextBox)
        Me.KryptonPanel1.Controls.Add(Me.btnCancel)
        Me.KryptonPanel1.Controls.Add(Me.btnOK)
        Me.KryptonPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.KryptonPanel1.Location = New System.Drawing.Point(0, 0)
        Me.KryptonPanel1.Name = "KryptonPanel1"
        Me.KryptonPanel1.PanelBackStyle = ComponentFactory.Krypton.Toolkit.PaletteBackStyle.PanelAlternate
        Me.KryptonPanel1.Size = New System.Drawing.Size(626, 241)
        Me.KryptonPanel1.TabIndex = 0
        '
        'EnglishTextBox
        '
        Me.EnglishTextBox.Location = New System.Drawing.Point(115, 46)
        Me.EnglishTextBox.Name = "TransTextBox"
        Me.EnglishTextBox.Size = New System.Drawing.Size(499, 20)
        Me.EnglishTextBox.TabIndex = 7
        '
        'EnglishLabel
        '
        Me.EnglishLabel.Location = New System.Drawing.Point(13, 46)
        Me.EnglishLabel.Name = "EnglishLabel"
        Me.EnglishLabel.Size = New System.Drawing.Size(49, 20)
        Me.EnglishLabel.TabIndex = 5
        Me.EnglishLabel.TabStop = False
        Me.EnglishLabel.Text = "English"
        Me.EnglishLabel.Values.ExtraText = ""
        Me.EnglishLabel.Values.Image = Nothing
        Me.EnglishLabel.Values.Text = "English"
        '
        'OriginalLabel
        '
        Me.OriginalLabel.Location = New System.Drawing.Point(12, 14)
        Me.OriginalLabel.Name = "OriginalLabel"
        Me.OriginalLabel.Size = New System.Drawing.Size(80, 20)
        Me.OriginalLabel.TabIndex = 4
        Me.OriginalLabel.TabStop = False
        Me.OriginalLabel.Text = "Original Text"
        Me.OriginalLabel.Values.ExtraText = ""
        Me.OriginalLabel.Values.Image = Nothing
        Me.OriginalLabel.Values.Text = "Original Text"
        '
        'OrgTextBox
        '
        Me.OrgTextBox.Location = New System.Drawing.Point(115, 14)
        Me.OrgTextBox.MaxLength = 50
        Me.OrgTextBox.Name = "OrgTextBox"
        Me.OrgTextBox.Size = New System.Drawing.Size(499, 20)
        Me.OrgTextBox.TabIndex = 6
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(524, 198)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(90, 31)
        Me.btnCancel.TabIndex = 3
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.Values.ExtraText = ""
        Me.btnCancel.Values.Image = Nothing
        Me.btnCancel.Values.ImageStates.ImageCheckedNormal = Nothing
        Me.btnCancel.Values.ImageStates.ImageCheckedPressed = Nothing
        Me.btnCancel.Values.ImageStates.ImageCheckedTracking = Nothing
        Me.btnCancel.Values.Text = "Cancel"
        '
        'btnOK
        '
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Location = New System.Drawing.Point(419, 198)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(90, 31)
        Me.btnOK.TabIndex = 2
        Me.btnOK.Text = "OK"
        Me.btnOK.Values.ExtraText = ""
        Me.btnOK.Values.Image = Nothing
        Me.btnOK.Values.ImageStates.ImageCheckedNormal = Nothing
        Me.btnOK.Values.ImageStates.ImageCheckedPressed = Nothing
        Me.btnOK.Values.ImageStates.ImageCheckedTracking = Nothing
        Me.btnOK.Values.Text = "OK"
        '
        'VietnameseLabel1
        '
        Me.VietnameseLabel1.Location = New System.Drawing.Point(13, 72)
        Me.VietnameseLabel1.Name = "VietnameseLabel1"
        Me.VietnameseLabel1.Size = New System.Drawing.Size(74, 20)
        Me.VietnameseLabel1.TabIndex = 5
        Me.VietnameseLabel1.TabStop = False
        Me.VietnameseLabel1.Text = "Vietnamese"
        Me.VietnameseLabel1.Values.ExtraText = ""
        Me.VietnameseLabel1.Values.Image = Nothing
        Me.VietnameseLabel1.Values.Text = "Vietnamese"
        '
        'VietnameseTextBox
        '
        Me.VietnameseTextBox.Location = New System.Drawing.Point(115, 72)
        Me.VietnameseTextBox.Name = "VietnameseTextBox"
        Me.VietnameseTextBox.Size = New System.Drawing.Size(499, 20)
        Me.VietnameseTextBox.TabIndex = 7
        '
        'RussianLabel2
        '
        Me.RussianLabel2.Location = New System.Drawing.Point(13, 98)
        Me.RussianLabel2.Name = "RussianLabel2"
        Me.RussianLabel2.Size = New System.Drawing.Size(52, 20)
        Me.RussianLabel2.TabIndex = 5
        Me.RussianLabel2.TabStop = False
        Me.RussianLabel2.Text = "Russian"
        Me.RussianLabel2.Values.ExtraText = ""
        Me.RussianLabel2.Values.Image = Nothing
        Me.RussianLabel2.Values.Text = "Russian"
        '
        'RussianTextBox
        '
        Me.RussianTextBox.Location = New System.Drawing.Point(115, 98)
        Me.RussianTextBox.Name = "RussianTextBox"
        Me.RussianTextBox.Size = New System.Drawing.Size(499, 20)
        Me.RussianTextBox.TabIndex = 7
        '
        'Language4Label3
        '
        Me.Language4Label3.Location = New System.Drawing.Point(13, 124)
        Me.Language4Label3.Name = "Language4Label3"
        Me.Language4Label3.Size = New System.Drawing.Size(74, 20)
        Me.Language4Label3.TabIndex = 5
        Me.Language4Label3.TabStop = False
        Me.Language4Label3.Text = "Language 4"
        Me.Language4Label3.Values.ExtraText = ""
        Me.Language4Label3.Values.Image = Nothing
        Me.Language4Label3.Values.Text = "Language 4"
        '
        'Translation4TextBox
        '
        Me.Translation4TextBox.Location = New System.Drawing.Point(115, 124)
        Me.Translation4TextBox.Name = "Translation4TextBox"
        Me.Translation4TextBox.Size = New System.Drawing.Size(499, 20)
        Me.Translation4TextBox.TabIndex = 7
        '
        'Language5Label
        '
        Me.Language5Label.Location = New System.Drawing.Point(13, 150)
        Me.Language5Label.Name = "Language5Label"
        Me.Language5Label.Size = New System.Drawing.Size(74, 20)
        Me.Language5Label.TabIndex = 5
        Me.Language5Label.TabStop = False
        Me.Language5Label.Text = "Language 5"
        Me.Language5Label.Values.ExtraText = ""
        Me.Language5Label.Values.Image = Nothing
        Me.Language5Label.Values.Text = "Language 5"
        '
        'Translation5TextBox
        '
        Me.Translation5TextBox.Location = New System.Drawing.Point(115, 150)
        Me.Translation5TextBox.Name = "Translation5TextBox"
        Me.Translation5TextBox.Size = New System.Drawing.Size(499, 20)
        Me.Translation5TextBox.TabIndex = 7
        '
        'TranslationDialog
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(626, 241)
        Me.Controls.Add(Me.KryptonPanel1)
        Me.Name = "TranslationDialog"
        Me.Text = "Translation"
        CType(Me.KryptonPanel1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.KryptonPanel1.ResumeLayout(False)
        Me.KryptonPanel1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents KryptonPanel1 As ComponentFactory.Krypton.Toolkit.KryptonPanel
    Friend WithEvents btnCancel As ComponentFactory.Krypton.Toolkit.KryptonButton
    Friend WithEvents btnOK As ComponentFactory.Krypton.Toolkit.KryptonButton
    Friend WithEvents EnglishTextBox As ComponentFactory.Krypton.Toolkit.KryptonTextBox
    Friend WithEvents EnglishLabel As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents OriginalLabel As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents OrgTextBox As ComponentFactory.Krypton.Toolkit.KryptonTextBox
    Friend WithEvents Translation5TextBox As ComponentFactory.Krypton.Toolkit.KryptonTextBox
    Friend WithEvents Language5Label As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents Translation4TextBox As ComponentFactory.Krypton.Toolkit.KryptonTextBox
    Friend WithEvents Language4Label3 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents RussianTextBox As ComponentFactory.Krypton.Toolkit.KryptonTextBox
    Friend WithEvents RussianLabel2 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents VietnameseTextBox As ComponentFactory.Krypton.Toolkit.KryptonTextBox
    Friend WithEvents VietnameseLabel1 As ComponentFactory.Krypton.Toolkit.KryptonLabel
End Class
End Namespace
