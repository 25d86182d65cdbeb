<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DisposeAsset
    Inherits ComponentFactory.Krypton.Toolkit.KryptonForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Friend WithEvents KryptonPanel As ComponentFactory.Krypton.Toolkit.KryptonPanel
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim TransDateLabel As ComponentFactory.Krypton.Toolkit.KryptonLabel
        Dim TreferenceLabel As ComponentFactory.Krypton.Toolkit.KryptonLabel
        Dim AnalT0Label As ComponentFactory.Krypton.Toolkit.KryptonLabel
        Dim AnalT1Label As ComponentFactory.Krypton.Toolkit.KryptonLabel
        Dim AnalT3Label As ComponentFactory.Krypton.Toolkit.KryptonLabel
        Dim AnalT2Label As ComponentFactory.Krypton.Toolkit.KryptonLabel
        Dim AnalT4Label As ComponentFactory.Krypton.Toolkit.KryptonLabel
        Dim AnalT5Label As ComponentFactory.Krypton.Toolkit.KryptonLabel
        Dim AnalT6Label As ComponentFactory.Krypton.Toolkit.KryptonLabel
        Dim AnalT7Label As ComponentFactory.Krypton.Toolkit.KryptonLabel
        Dim AnalT8Label As ComponentFactory.Krypton.Toolkit.KryptonLabel
        Dim AnalT9Label As ComponentFactory.Krypton.Toolkit.KryptonLabel
        Dim DisposalPeriodFromLabel As ComponentFactory.Krypton.Toolkit.KryptonLabel
        Dim DisposalPeriodToLabel As ComponentFactory.Krypton.Toolkit.KryptonLabel
        Dim DisposalSuspenseAccountLabel As ComponentFactory.Krypton.Toolkit.KryptonLabel
        Dim PlDisposalAccountLabel As ComponentFactory.Krypton.Toolkit.KryptonLabel
        Me.KryptonPanel = New ComponentFactory.Krypton.Toolkit.KryptonPanel()
        Me.TdateLink = New velvatix.UI.CalendarLink()
        Me.TransDateKryptonTextBox = New ComponentFactory.Krypton.Toolkit.KryptonTextBox()
        Me.DIBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.KryptonBorderEdge2 = New ComponentFactory.Krypton.Toolkit.KryptonBorderEdge()
        Me.KryptonBorderEdge1 = New ComponentFactory.Krypton.Toolkit.KryptonBorderEdge()
        Me.KryptonBorderEdge3 = New ComponentFactory.Krypton.Toolkit.KryptonBorderEdge()
        Me.lbLedgerAccounts = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.lbProcessingRange = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.ANAL_Consolidation = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.DisposalSuspenseAccountLabel1 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.PlDisposalAccountLabel1 = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        Me.QueryRange10 = New velvatix.UI.QueryRange()
        Me.DisposalPeriodFromKryptonTextBox = New ComponentFactory.Krypton.Toolkit.KryptonTextBox()
        Me.DisposalPeriodToKryptonTextBox = New ComponentFactory.Krypton.Toolkit.KryptonTextBox()
        Me.PlDisposalAccountKryptonTextBox = New ComponentFactory.Krypton.Toolkit.KryptonTextBox()
        Me.DisposalSuspenseAccountKryptonTextBox = New ComponentFactory.Krypton.Toolkit.KryptonTextBox()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.StatusLabel = New System.Windows.Forms.ToolStripStatusLabel()
        Me.btnRun = New ComponentFactory.Krypton.Toolkit.KryptonButton()
        Me.QueryLink1 = New velvatix.UI.QueryLink()
        Me.KQueryLink11 = New velvatix.UI.QueryLink()
        Me.KQueryLink10 = New velvatix.UI.QueryLink()
        Me.AnalT9KryptonTextBox = New ComponentFactory.Krypton.Toolkit.KryptonTextBox()
        Me.KQueryLink9 = New velvatix.UI.QueryLink()
        Me.AnalT8KryptonTextBox = New ComponentFactory.Krypton.Toolkit.KryptonTextBox()
        Me.KQueryLink8 = New velvatix.UI.QueryLink()
        Me.AnalT7KryptonTextBox = New ComponentFactory.Krypton.Toolkit.KryptonTextBox()
        Me.KQueryLink7 = New velvatix.UI.QueryLink()
        Me.AnalT6KryptonTextBox = New ComponentFactory.Krypton.Toolkit.KryptonTextBox()
        Me.KQueryLink6 = New velvatix.UI.QueryLink()
        Me.AnalT5KryptonTextBox = New ComponentFactory.Krypton.Toolkit.KryptonTextBox()
        Me.KQueryLink5 = New velvatix.UI.QueryLink()
        Me.AnalT4KryptonTextBox = New ComponentFactory.Krypton.Toolkit.KryptonTextBox()
        Me.KQueryLink4 = New velvatix.UI.QueryLink()
        Me.AnalT3KryptonTextBox = New ComponentFactory.Krypton.Toolkit.KryptonTextBox()
        Me.KQueryLink3 = New velvatix.UI.QueryLink()
        Me.AnalT2KryptonTextBox = New ComponentFactory.Krypton.Toolkit.KryptonTextBox()
        Me.KQueryLink2 = New velvatix.UI.QueryLink()
        Me.AnalT1KryptonTextBox = New ComponentFactory.Krypton.Toolkit.KryptonTextBox()
        Me.KQueryLink1 = New velvatix.UI.QueryLink()
        Me.AnalT0KryptonTextBox = New ComponentFactory.Krypton.Toolkit.KryptonTextBox()
        Me.TreferenceKryptonTextBox = New ComponentFactory.Krypton.Toolkit.KryptonTextBox()
        Me.ErrorProvider1 = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.BindingSourceRefresh1 = New Csla.Windows.BindingSourceRefresh(Me.components)
        TransDateLabel = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        TreferenceLabel = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        AnalT0Label = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        AnalT1Label = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        AnalT3Label = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        AnalT2Label = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        AnalT4Label = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        AnalT5Label = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        AnalT6Label = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        AnalT7Label = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        AnalT8Label = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        AnalT9Label = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        DisposalPeriodFromLabel = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        DisposalPeriodToLabel = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        DisposalSuspenseAccountLabel = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        PlDisposalAccountLabel = New ComponentFactory.Krypton.Toolkit.KryptonLabel()
        CType(Me.KryptonPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.KryptonPanel.SuspendLayout()
        CType(Me.DIBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.StatusStrip1.SuspendLayout()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TransDateLabel
        '
        TransDateLabel.Location = New System.Drawing.Point(39, 94)
        TransDateLabel.Margin = New System.Windows.Forms.Padding(4)
        TransDateLabel.Name = "TransDate"
        TransDateLabel.Size = New System.Drawing.Size(86, 20)
        TransDateLabel.TabIndex = 4
        TransDateLabel.TabStop = False
        TransDateLabel.Text = "Trans Date:"
        TransDateLabel.Values.ExtraText = ""
        TransDateLabel.Values.Image = Nothing
        TransDateLabel.Values.Text = "Trans Date:"
        '
        'TreferenceLabel
        '
        TreferenceLabel.Location = New System.Drawing.Point(39, 59)
        TreferenceLabel.Margin = New System.Windows.Forms.Padding(4)
        TreferenceLabel.Name = "Treference"
        TreferenceLabel.Size = New System.Drawing.Size(85, 20)
        TreferenceLabel.TabIndex = 6
        TreferenceLabel.TabStop = False
        TreferenceLabel.Text = "Treference:"
        TreferenceLabel.Values.ExtraText = ""
        TreferenceLabel.Values.Image = Nothing
        TreferenceLabel.Values.Text = "Treference:"
        '
        'AnalT0Label
        '
        AnalT0Label.Location = New System.Drawing.Point(753, 97)
        AnalT0Label.Margin = New System.Windows.Forms.Padding(4)
        AnalT0Label.Name = "AnalT0"
        AnalT0Label.Size = New System.Drawing.Size(65, 20)
        AnalT0Label.TabIndex = 16
        AnalT0Label.TabStop = False
        AnalT0Label.Text = "Anal T0:"
        AnalT0Label.UseMnemonic = False
        AnalT0Label.Values.ExtraText = ""
        AnalT0Label.Values.Image = Nothing
        AnalT0Label.Values.Text = "Anal T0:"
        '
        'AnalT1Label
        '
        AnalT1Label.Location = New System.Drawing.Point(753, 130)
        AnalT1Label.Margin = New System.Windows.Forms.Padding(4)
        AnalT1Label.Name = "AnalT1"
        AnalT1Label.Size = New System.Drawing.Size(65, 20)
        AnalT1Label.TabIndex = 18
        AnalT1Label.TabStop = False
        AnalT1Label.Text = "Anal T1:"
        AnalT1Label.UseMnemonic = False
        AnalT1Label.Values.ExtraText = ""
        AnalT1Label.Values.Image = Nothing
        AnalT1Label.Values.Text = "Anal T1:"
        '
        'AnalT3Label
        '
        AnalT3Label.Location = New System.Drawing.Point(753, 197)
        AnalT3Label.Margin = New System.Windows.Forms.Padding(4)
        AnalT3Label.Name = "AnalT3"
        AnalT3Label.Size = New System.Drawing.Size(65, 20)
        AnalT3Label.TabIndex = 20
        AnalT3Label.TabStop = False
        AnalT3Label.Text = "Anal T3:"
        AnalT3Label.UseMnemonic = False
        AnalT3Label.Values.ExtraText = ""
        AnalT3Label.Values.Image = Nothing
        AnalT3Label.Values.Text = "Anal T3:"
        '
        'AnalT2Label
        '
        AnalT2Label.Location = New System.Drawing.Point(753, 164)
        AnalT2Label.Margin = New System.Windows.Forms.Padding(4)
        AnalT2Label.Name = "AnalT2"
        AnalT2Label.Size = New System.Drawing.Size(65, 20)
        AnalT2Label.TabIndex = 22
        AnalT2Label.TabStop = False
        AnalT2Label.Text = "Anal T2:"
        AnalT2Label.UseMnemonic = False
        AnalT2Label.Values.ExtraText = ""
        AnalT2Label.Values.Image = Nothing
        AnalT2Label.Values.Text = "Anal T2:"
        '
        'AnalT4Label
        '
        AnalT4Label.Location = New System.Drawing.Point(753, 230)
        AnalT4Label.Margin = New System.Windows.Forms.Padding(4)
        AnalT4Label.Name = "AnalT4"
        AnalT4Label.Size = New System.Drawing.Size(65, 20)
        AnalT4Label.TabIndex = 24
        AnalT4Label.TabStop = False
        AnalT4Label.Text = "Anal T4:"
        AnalT4Label.UseMnemonic = False
        AnalT4Label.Values.ExtraText = ""
        AnalT4Label.Values.Image = Nothing
        AnalT4Label.Values.Text = "Anal T4:"
        '
        'AnalT5Label
        '
        AnalT5Label.Location = New System.Drawing.Point(753, 263)
        AnalT5Label.Margin = New System.Windows.Forms.Padding(4)
        AnalT5Label.Name = "AnalT5"
        AnalT5Label.Size = New System.Drawing.Size(65, 20)
        AnalT5Label.TabIndex = 26
        AnalT5Label.TabStop = False
        AnalT5Label.Text = "Anal T5:"
        AnalT5Label.UseMnemonic = False
        AnalT5Label.Values.ExtraText = ""
        AnalT5Label.Values.Image = Nothing
        AnalT5Label.Values.Text = "Anal T5:"
        '
        'AnalT6Label
        '
        AnalT6Label.Location = New System.Drawing.Point(753, 297)
        AnalT6Label.Margin = New System.Windows.Forms.Padding(4)
        AnalT6Label.Name = "AnalT6"
        AnalT6Label.Size = New System.Drawing.Size(65, 20)
        AnalT6Label.TabIndex = 28
        AnalT6Label.TabStop = False
        AnalT6Label.Text = "Anal T6:"
        AnalT6Label.UseMnemonic = False
        AnalT6Label.Values.ExtraText = ""
        AnalT6Label.Values.Image = Nothing
        AnalT6Label.Values.Text = "Anal T6:"
        '
        'AnalT7Label
        '
        AnalT7Label.Location = New System.Drawing.Point(753, 330)
        AnalT7Label.Margin = New System.Windows.Forms.Padding(4)
        AnalT7Label.Name = "AnalT7"
        AnalT7Label.Size = New System.Drawing.Size(65, 20)
        AnalT7Label.TabIndex = 30
        AnalT7Label.TabStop = False
        AnalT7Label.Text = "Anal T7:"
        AnalT7Label.UseMnemonic = False
        AnalT7Label.Values.ExtraText = ""
        AnalT7Label.Values.Image = Nothing
        AnalT7Label.Values.Text = "Anal T7:"
        '
        'AnalT8Label
        '
        AnalT8Label.Location = New System.Drawing.Point(753, 363)
        AnalT8Label.Margin = New System.Windows.Forms.Padding(4)
        AnalT8Label.Name = "AnalT8"
        AnalT8Label.Size = New System.Drawing.Size(65, 20)
        AnalT8Label.TabIndex = 32
        AnalT8Label.TabStop = False
        AnalT8Label.Text = "Anal T8:"
        AnalT8Label.UseMnemonic = False
        AnalT8Label.Values.ExtraText = ""
        AnalT8Label.Values.Image = Nothing
        AnalT8Label.Values.Text = "Anal T8:"
        '
        'AnalT9Label
        '
        AnalT9Label.Location = New System.Drawing.Point(753, 396)
        AnalT9Label.Margin = New System.Windows.Forms.Padding(4)
        AnalT9Label.Name = "AnalT9"
        AnalT9Label.Size = New System.Drawing.Size(65, 20)
        AnalT9Label.TabIndex = 34
        AnalT9Label.TabStop = False
        AnalT9Label.Text = "Anal T9:"
        AnalT9Label.UseMnemonic = False
        AnalT9Label.Values.ExtraText = ""
        AnalT9Label.Values.Image = Nothing
        AnalT9Label.Values.Text = "Anal T9:"
        '
        'DisposalPeriodFromLabel
        '
        DisposalPeriodFromLabel.Location = New System.Drawing.Point(39, 229)
        DisposalPeriodFromLabel.Margin = New System.Windows.Forms.Padding(4)
        DisposalPeriodFromLabel.Name = "DisposalPeriodFromLabel"
        DisposalPeriodFromLabel.Size = New System.Drawing.Size(154, 20)
        DisposalPeriodFromLabel.TabIndex = 45
        DisposalPeriodFromLabel.Text = "Disposal Period From:"
        DisposalPeriodFromLabel.Values.ExtraText = ""
        DisposalPeriodFromLabel.Values.Image = Nothing
        DisposalPeriodFromLabel.Values.Text = "Disposal Period From:"
        '
        'DisposalPeriodToLabel
        '
        DisposalPeriodToLabel.Location = New System.Drawing.Point(39, 263)
        DisposalPeriodToLabel.Margin = New System.Windows.Forms.Padding(4)
        DisposalPeriodToLabel.Name = "DisposalPeriodToLabel"
        DisposalPeriodToLabel.Size = New System.Drawing.Size(137, 20)
        DisposalPeriodToLabel.TabIndex = 47
        DisposalPeriodToLabel.Text = "Disposal Period To:"
        DisposalPeriodToLabel.Values.ExtraText = ""
        DisposalPeriodToLabel.Values.Image = Nothing
        DisposalPeriodToLabel.Values.Text = "Disposal Period To:"
        '
        'DisposalSuspenseAccountLabel
        '
        DisposalSuspenseAccountLabel.Location = New System.Drawing.Point(39, 428)
        DisposalSuspenseAccountLabel.Margin = New System.Windows.Forms.Padding(4)
        DisposalSuspenseAccountLabel.Name = "DisposalSuspenseAccountLabel"
        DisposalSuspenseAccountLabel.Size = New System.Drawing.Size(195, 20)
        DisposalSuspenseAccountLabel.TabIndex = 49
        DisposalSuspenseAccountLabel.Text = "Disposal Suspense Account:"
        DisposalSuspenseAccountLabel.Values.ExtraText = ""
        DisposalSuspenseAccountLabel.Values.Image = Nothing
        DisposalSuspenseAccountLabel.Values.Text = "Disposal Suspense Account:"
        '
        'PlDisposalAccountLabel
        '
        PlDisposalAccountLabel.Location = New System.Drawing.Point(39, 391)
        PlDisposalAccountLabel.Margin = New System.Windows.Forms.Padding(4)
        PlDisposalAccountLabel.Name = "PlDisposalAccountLabel"
        PlDisposalAccountLabel.Size = New System.Drawing.Size(143, 20)
        PlDisposalAccountLabel.TabIndex = 51
        PlDisposalAccountLabel.Text = "Pl Disposal Account:"
        PlDisposalAccountLabel.Values.ExtraText = ""
        PlDisposalAccountLabel.Values.Image = Nothing
        PlDisposalAccountLabel.Values.Text = "Pl Disposal Account:"
        '
        'KryptonPanel
        '
        Me.KryptonPanel.Controls.Add(Me.TdateLink)
        Me.KryptonPanel.Controls.Add(Me.KryptonBorderEdge2)
        Me.KryptonPanel.Controls.Add(Me.KryptonBorderEdge1)
        Me.KryptonPanel.Controls.Add(Me.KryptonBorderEdge3)
        Me.KryptonPanel.Controls.Add(Me.lbLedgerAccounts)
        Me.KryptonPanel.Controls.Add(Me.lbProcessingRange)
        Me.KryptonPanel.Controls.Add(Me.ANAL_Consolidation)
        Me.KryptonPanel.Controls.Add(Me.DisposalSuspenseAccountLabel1)
        Me.KryptonPanel.Controls.Add(Me.PlDisposalAccountLabel1)
        Me.KryptonPanel.Controls.Add(Me.QueryRange10)
        Me.KryptonPanel.Controls.Add(PlDisposalAccountLabel)
        Me.KryptonPanel.Controls.Add(Me.PlDisposalAccountKryptonTextBox)
        Me.KryptonPanel.Controls.Add(DisposalSuspenseAccountLabel)
        Me.KryptonPanel.Controls.Add(Me.DisposalSuspenseAccountKryptonTextBox)
        Me.KryptonPanel.Controls.Add(DisposalPeriodToLabel)
        Me.KryptonPanel.Controls.Add(Me.DisposalPeriodToKryptonTextBox)
        Me.KryptonPanel.Controls.Add(DisposalPeriodFromLabel)
        Me.KryptonPanel.Controls.Add(Me.DisposalPeriodFromKryptonTextBox)
        Me.KryptonPanel.Controls.Add(Me.StatusStrip1)
        Me.KryptonPanel.Controls.Add(Me.btnRun)
        Me.KryptonPanel.Controls.Add(Me.QueryLink1)
        Me.KryptonPanel.Controls.Add(Me.KQueryLink11)
        Me.KryptonPanel.Controls.Add(Me.KQueryLink10)
        Me.KryptonPanel.Controls.Add(Me.KQueryLink9)
        Me.KryptonPanel.Controls.Add(Me.KQueryLink8)
        Me.KryptonPanel.Controls.Add(Me.KQueryLink7)
        Me.KryptonPanel.Controls.Add(Me.KQueryLink6)
        Me.KryptonPanel.Controls.Add(Me.KQueryLink5)
        Me.KryptonPanel.Controls.Add(Me.KQueryLink4)
        Me.KryptonPanel.Controls.Add(Me.KQueryLink3)
        Me.KryptonPanel.Controls.Add(Me.KQueryLink2)
        Me.KryptonPanel.Controls.Add(Me.KQueryLink1)
        Me.KryptonPanel.Controls.Add(AnalT9Label)
        Me.KryptonPanel.Controls.Add(Me.AnalT9KryptonTextBox)
        Me.KryptonPanel.Controls.Add(AnalT8Label)
        Me.KryptonPanel.Controls.Add(Me.AnalT8KryptonTextBox)
        Me.KryptonPanel.Controls.Add(AnalT7Label)
        Me.KryptonPanel.Controls.Add(Me.AnalT7KryptonTextBox)
        Me.KryptonPanel.Controls.Add(AnalT6Label)
        Me.KryptonPanel.Controls.Add(Me.AnalT6KryptonTextBox)
        Me.KryptonPanel.Controls.Add(AnalT5Label)
        Me.KryptonPanel.Controls.Add(Me.AnalT5KryptonTextBox)
        Me.KryptonPanel.Controls.Add(AnalT4Label)
        Me.KryptonPanel.Controls.Add(Me.AnalT4KryptonTextBox)
        Me.KryptonPanel.Controls.Add(AnalT2Label)
        Me.KryptonPanel.Controls.Add(Me.AnalT2KryptonTextBox)
        Me.KryptonPanel.Controls.Add(AnalT3Label)
        Me.KryptonPanel.Controls.Add(Me.AnalT3KryptonTextBox)
        Me.KryptonPanel.Controls.Add(AnalT1Label)
        Me.KryptonPanel.Controls.Add(Me.AnalT1KryptonTextBox)
        Me.KryptonPanel.Controls.Add(AnalT0Label)
        Me.KryptonPanel.Controls.Add(Me.AnalT0KryptonTextBox)
        Me.KryptonPanel.Controls.Add(TreferenceLabel)
        Me.KryptonPanel.Controls.Add(Me.TreferenceKryptonTextBox)
        Me.KryptonPanel.Controls.Add(TransDateLabel)
        Me.KryptonPanel.Controls.Add(Me.TransDateKryptonTextBox)
        Me.KryptonPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.KryptonPanel.Location = New System.Drawing.Point(0, 0)
        Me.KryptonPanel.Margin = New System.Windows.Forms.Padding(4)
        Me.KryptonPanel.Name = "KryptonPanel"
        Me.KryptonPanel.PanelBackStyle = ComponentFactory.Krypton.Toolkit.PaletteBackStyle.PanelAlternate
        Me.KryptonPanel.Size = New System.Drawing.Size(1241, 559)
        Me.KryptonPanel.TabIndex = 0
        '
        'TdateLink
        '
        Me.TdateLink.BackColor = System.Drawing.Color.Transparent
        Me.TdateLink.DateTextBox = Me.TransDateKryptonTextBox
        Me.TdateLink.LinkLabel = TransDateLabel
        Me.TdateLink.Location = New System.Drawing.Point(403, 93)
        Me.TdateLink.Margin = New System.Windows.Forms.Padding(5)
        Me.TdateLink.Name = "TdateLink"
        Me.TdateLink.Size = New System.Drawing.Size(18, 22)
        Me.TdateLink.TabIndex = 76
        Me.TdateLink.TabStop = False
        '
        'TransDateKryptonTextBox
        '
        Me.TransDateKryptonTextBox.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.DIBindingSource, "TransDate", True))
        Me.TransDateKryptonTextBox.Location = New System.Drawing.Point(265, 94)
        Me.TransDateKryptonTextBox.Margin = New System.Windows.Forms.Padding(4)
        Me.TransDateKryptonTextBox.Name = "TransDateKryptonTextBox"
        Me.TransDateKryptonTextBox.Size = New System.Drawing.Size(133, 23)
        Me.TransDateKryptonTextBox.TabIndex = 2
        '
        'DIBindingSource
        '
        Me.DIBindingSource.DataSource = GetType(velvatix.BO.FA.DI)
        Me.BindingSourceRefresh1.SetReadValuesOnChange(Me.DIBindingSource, True)
        '
        'KryptonBorderEdge2
        '
        Me.KryptonBorderEdge2.Location = New System.Drawing.Point(39, 361)
        Me.KryptonBorderEdge2.Margin = New System.Windows.Forms.Padding(4)
        Me.KryptonBorderEdge2.Name = "KryptonBorderEdge2"
        Me.KryptonBorderEdge2.Size = New System.Drawing.Size(467, 1)
        Me.KryptonBorderEdge2.StateCommon.Color2 = System.Drawing.Color.White
        Me.KryptonBorderEdge2.StateCommon.ColorAlign = ComponentFactory.Krypton.Toolkit.PaletteRectangleAlign.Control
        Me.KryptonBorderEdge2.StateCommon.ColorAngle = 0.0!
        Me.KryptonBorderEdge2.StateCommon.ColorStyle = ComponentFactory.Krypton.Toolkit.PaletteColorStyle.HalfCut
        Me.KryptonBorderEdge2.TabIndex = 74
        Me.KryptonBorderEdge2.TabStop = False
        Me.KryptonBorderEdge2.Text = "KryptonBorderEdge3"
        '
        'KryptonBorderEdge1
        '
        Me.KryptonBorderEdge1.Location = New System.Drawing.Point(39, 204)
        Me.KryptonBorderEdge1.Margin = New System.Windows.Forms.Padding(4)
        Me.KryptonBorderEdge1.Name = "KryptonBorderEdge1"
        Me.KryptonBorderEdge1.Size = New System.Drawing.Size(467, 1)
        Me.KryptonBorderEdge1.StateCommon.Color2 = System.Drawing.Color.White
        Me.KryptonBorderEdge1.StateCommon.ColorAlign = ComponentFactory.Krypton.Toolkit.PaletteRectangleAlign.Control
        Me.KryptonBorderEdge1.StateCommon.ColorAngle = 0.0!
        Me.KryptonBorderEdge1.StateCommon.ColorStyle = ComponentFactory.Krypton.Toolkit.PaletteColorStyle.HalfCut
        Me.KryptonBorderEdge1.TabIndex = 74
        Me.KryptonBorderEdge1.TabStop = False
        Me.KryptonBorderEdge1.Text = "KryptonBorderEdge3"
        '
        'KryptonBorderEdge3
        '
        Me.KryptonBorderEdge3.Location = New System.Drawing.Point(711, 74)
        Me.KryptonBorderEdge3.Margin = New System.Windows.Forms.Padding(4)
        Me.KryptonBorderEdge3.Name = "KryptonBorderEdge3"
        Me.KryptonBorderEdge3.Size = New System.Drawing.Size(467, 1)
        Me.KryptonBorderEdge3.StateCommon.Color2 = System.Drawing.Color.White
        Me.KryptonBorderEdge3.StateCommon.ColorAlign = ComponentFactory.Krypton.Toolkit.PaletteRectangleAlign.Control
        Me.KryptonBorderEdge3.StateCommon.ColorAngle = 0.0!
        Me.KryptonBorderEdge3.StateCommon.ColorStyle = ComponentFactory.Krypton.Toolkit.PaletteColorStyle.HalfCut
        Me.KryptonBorderEdge3.TabIndex = 74
        Me.KryptonBorderEdge3.TabStop = False
        Me.KryptonBorderEdge3.Text = "KryptonBorderEdge3"
        '
        'lbLedgerAccounts
        '
        Me.lbLedgerAccounts.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.TitleControl
        Me.lbLedgerAccounts.Location = New System.Drawing.Point(39, 320)
        Me.lbLedgerAccounts.Margin = New System.Windows.Forms.Padding(4)
        Me.lbLedgerAccounts.Name = "lbLedgerAccounts"
        Me.lbLedgerAccounts.Size = New System.Drawing.Size(175, 30)
        Me.lbLedgerAccounts.TabIndex = 75
        Me.lbLedgerAccounts.TabStop = False
        Me.lbLedgerAccounts.Text = "Ledger Account"
        Me.lbLedgerAccounts.Values.ExtraText = ""
        Me.lbLedgerAccounts.Values.Image = Nothing
        Me.lbLedgerAccounts.Values.Text = "Ledger Account"
        '
        'lbProcessingRange
        '
        Me.lbProcessingRange.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.TitleControl
        Me.lbProcessingRange.Location = New System.Drawing.Point(39, 164)
        Me.lbProcessingRange.Margin = New System.Windows.Forms.Padding(4)
        Me.lbProcessingRange.Name = "lbProcessingRange"
        Me.lbProcessingRange.Size = New System.Drawing.Size(201, 30)
        Me.lbProcessingRange.TabIndex = 75
        Me.lbProcessingRange.TabStop = False
        Me.lbProcessingRange.Text = "Processing Range"
        Me.lbProcessingRange.Values.ExtraText = ""
        Me.lbProcessingRange.Values.Image = Nothing
        Me.lbProcessingRange.Values.Text = "Processing Range"
        '
        'ANAL_Consolidation
        '
        Me.ANAL_Consolidation.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.TitleControl
        Me.ANAL_Consolidation.Location = New System.Drawing.Point(711, 33)
        Me.ANAL_Consolidation.Margin = New System.Windows.Forms.Padding(4)
        Me.ANAL_Consolidation.Name = "ANAL_Consolidation"
        Me.ANAL_Consolidation.Size = New System.Drawing.Size(307, 30)
        Me.ANAL_Consolidation.TabIndex = 75
        Me.ANAL_Consolidation.TabStop = False
        Me.ANAL_Consolidation.Text = "Analysis Code Consolidation"
        Me.ANAL_Consolidation.Values.ExtraText = ""
        Me.ANAL_Consolidation.Values.Image = Nothing
        Me.ANAL_Consolidation.Values.Text = "Analysis Code Consolidation"
        '
        'DisposalSuspenseAccountLabel1
        '
        Me.DisposalSuspenseAccountLabel1.Location = New System.Drawing.Point(445, 433)
        Me.DisposalSuspenseAccountLabel1.Margin = New System.Windows.Forms.Padding(4)
        Me.DisposalSuspenseAccountLabel1.Name = "DisposalSuspenseAccountLabel1"
        Me.DisposalSuspenseAccountLabel1.Size = New System.Drawing.Size(19, 20)
        Me.DisposalSuspenseAccountLabel1.TabIndex = 55
        Me.DisposalSuspenseAccountLabel1.Text = "_"
        Me.DisposalSuspenseAccountLabel1.UseMnemonic = False
        Me.DisposalSuspenseAccountLabel1.Values.ExtraText = ""
        Me.DisposalSuspenseAccountLabel1.Values.Image = Nothing
        Me.DisposalSuspenseAccountLabel1.Values.Text = "_"
        '
        'PlDisposalAccountLabel1
        '
        Me.PlDisposalAccountLabel1.Location = New System.Drawing.Point(448, 393)
        Me.PlDisposalAccountLabel1.Margin = New System.Windows.Forms.Padding(4)
        Me.PlDisposalAccountLabel1.Name = "PlDisposalAccountLabel1"
        Me.PlDisposalAccountLabel1.Size = New System.Drawing.Size(19, 20)
        Me.PlDisposalAccountLabel1.TabIndex = 55
        Me.PlDisposalAccountLabel1.Text = "_"
        Me.PlDisposalAccountLabel1.UseMnemonic = False
        Me.PlDisposalAccountLabel1.Values.ExtraText = ""
        Me.PlDisposalAccountLabel1.Values.Image = Nothing
        Me.PlDisposalAccountLabel1.Values.Text = "_"
        '
        'QueryRange10
        '
        Me.QueryRange10.BackColor = System.Drawing.Color.Transparent
        Me.QueryRange10.FromTextBox = Me.DisposalPeriodFromKryptonTextBox
        Me.QueryRange10.LinkLabel = Nothing
        Me.QueryRange10.LinkSourceCode = "Period"
        Me.QueryRange10.Location = New System.Drawing.Point(403, 233)
        Me.QueryRange10.Margin = New System.Windows.Forms.Padding(5)
        Me.QueryRange10.Name = "QueryRange10"
        Me.QueryRange10.Prompt = ""
        Me.QueryRange10.Size = New System.Drawing.Size(29, 25)
        Me.QueryRange10.TabIndex = 54
        Me.QueryRange10.ToTextBox = Me.DisposalPeriodToKryptonTextBox
        '
        'DisposalPeriodFromKryptonTextBox
        '
        Me.DisposalPeriodFromKryptonTextBox.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.DIBindingSource, "DisposalPeriodFrom", True))
        Me.DisposalPeriodFromKryptonTextBox.Location = New System.Drawing.Point(265, 230)
        Me.DisposalPeriodFromKryptonTextBox.Margin = New System.Windows.Forms.Padding(4)
        Me.DisposalPeriodFromKryptonTextBox.Name = "DisposalPeriodFromKryptonTextBox"
        Me.DisposalPeriodFromKryptonTextBox.Size = New System.Drawing.Size(133, 23)
        Me.DisposalPeriodFromKryptonTextBox.TabIndex = 3
        '
        'DisposalPeriodToKryptonTextBox
        '
        Me.DisposalPeriodToKryptonTextBox.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.DIBindingSource, "DisposalPeriodTo", True))
        Me.DisposalPeriodToKryptonTextBox.Location = New System.Drawing.Point(265, 265)
        Me.DisposalPeriodToKryptonTextBox.Margin = New System.Windows.Forms.Padding(4)
        Me.DisposalPeriodToKryptonTextBox.Name = "DisposalPeriodToKryptonTextBox"
        Me.DisposalPeriodToKryptonTextBox.Size = New System.Drawing.Size(133, 23)
        Me.DisposalPeriodToKryptonTextBox.TabIndex = 4
        '
        'PlDisposalAccountKryptonTextBox
        '
        Me.PlDisposalAccountKryptonTextBox.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.DIBindingSource, "PlDisposalAccount", True))
        Me.PlDisposalAccountKryptonTextBox.Location = New System.Drawing.Point(265, 393)
        Me.PlDisposalAccountKryptonTextBox.Margin = New System.Windows.Forms.Padding(4)
        Me.PlDisposalAccountKryptonTextBox.Name = "PlDisposalAccountKryptonTextBox"
        Me.PlDisposalAccountKryptonTextBox.Size = New System.Drawing.Size(133, 23)
        Me.PlDisposalAccountKryptonTextBox.TabIndex = 5
        '
        'DisposalSuspenseAccountKryptonTextBox
        '
        Me.DisposalSuspenseAccountKryptonTextBox.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.DIBindingSource, "DisposalSuspenseAccount", True))
        Me.DisposalSuspenseAccountKryptonTextBox.Location = New System.Drawing.Point(265, 430)
        Me.DisposalSuspenseAccountKryptonTextBox.Margin = New System.Windows.Forms.Padding(4)
        Me.DisposalSuspenseAccountKryptonTextBox.Name = "DisposalSuspenseAccountKryptonTextBox"
        Me.DisposalSuspenseAccountKryptonTextBox.Size = New System.Drawing.Size(133, 23)
        Me.DisposalSuspenseAccountKryptonTextBox.TabIndex = 6
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.400001!)
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.StatusLabel})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 536)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Padding = New System.Windows.Forms.Padding(1, 0, 19, 0)
        Me.StatusStrip1.RenderMode = System.Windows.Forms.ToolStripRenderMode.ManagerRenderMode
        Me.StatusStrip1.Size = New System.Drawing.Size(1241, 23)
        Me.StatusStrip1.TabIndex = 40
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'StatusLabel
        '
        Me.StatusLabel.Name = "StatusLabel"
        Me.StatusLabel.Size = New System.Drawing.Size(20, 18)
        Me.StatusLabel.Text = "..."
        '
        'btnRun
        '
        Me.btnRun.Location = New System.Drawing.Point(960, 464)
        Me.btnRun.Margin = New System.Windows.Forms.Padding(4)
        Me.btnRun.Name = "btnRun"
        Me.btnRun.Size = New System.Drawing.Size(219, 39)
        Me.btnRun.TabIndex = 17
        Me.btnRun.Text = "Run"
        Me.btnRun.Values.ExtraText = ""
        Me.btnRun.Values.Image = Nothing
        Me.btnRun.Values.ImageStates.ImageCheckedNormal = Nothing
        Me.btnRun.Values.ImageStates.ImageCheckedPressed = Nothing
        Me.btnRun.Values.ImageStates.ImageCheckedTracking = Nothing
        Me.btnRun.Values.Text = "Run"
        '
        'QueryLink1
        '
        Me.QueryLink1.BackColor = System.Drawing.Color.Transparent
        Me.QueryLink1.DescriptionLabel = Me.DisposalSuspenseAccountLabel1
        Me.QueryLink1.LinkLabel = Nothing
        Me.QueryLink1.LinkSourceCode = "CA"
        Me.QueryLink1.LinkTextBox = Me.DisposalSuspenseAccountKryptonTextBox
        Me.QueryLink1.Location = New System.Drawing.Point(407, 430)
        Me.QueryLink1.Margin = New System.Windows.Forms.Padding(5)
        Me.QueryLink1.Name = "QueryLink1"
        Me.QueryLink1.Prompt = ""
        Me.QueryLink1.Size = New System.Drawing.Size(33, 27)
        Me.QueryLink1.TabIndex = 6
        Me.QueryLink1.TabStop = False
        '
        'KQueryLink11
        '
        Me.KQueryLink11.BackColor = System.Drawing.Color.Transparent
        Me.KQueryLink11.DescriptionLabel = Me.PlDisposalAccountLabel1
        Me.KQueryLink11.LinkLabel = Nothing
        Me.KQueryLink11.LinkSourceCode = "CA"
        Me.KQueryLink11.LinkTextBox = Me.PlDisposalAccountKryptonTextBox
        Me.KQueryLink11.Location = New System.Drawing.Point(407, 393)
        Me.KQueryLink11.Margin = New System.Windows.Forms.Padding(5)
        Me.KQueryLink11.Name = "KQueryLink11"
        Me.KQueryLink11.Prompt = ""
        Me.KQueryLink11.Size = New System.Drawing.Size(33, 27)
        Me.KQueryLink11.TabIndex = 6
        Me.KQueryLink11.TabStop = False
        '
        'KQueryLink10
        '
        Me.KQueryLink10.BackColor = System.Drawing.Color.Transparent
        Me.KQueryLink10.DescriptionLabel = Nothing
        Me.KQueryLink10.LinkLabel = AnalT9Label
        Me.KQueryLink10.LinkSourceCode = "T9"
        Me.KQueryLink10.LinkTextBox = Me.AnalT9KryptonTextBox
        Me.KQueryLink10.Location = New System.Drawing.Point(1155, 395)
        Me.KQueryLink10.Margin = New System.Windows.Forms.Padding(5)
        Me.KQueryLink10.Name = "KQueryLink10"
        Me.KQueryLink10.Prompt = ""
        Me.KQueryLink10.Size = New System.Drawing.Size(33, 27)
        Me.KQueryLink10.TabIndex = 37
        Me.KQueryLink10.TabStop = False
        '
        'AnalT9KryptonTextBox
        '
        Me.AnalT9KryptonTextBox.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.DIBindingSource, "AnalT9", True))
        Me.AnalT9KryptonTextBox.Location = New System.Drawing.Point(1013, 396)
        Me.AnalT9KryptonTextBox.Margin = New System.Windows.Forms.Padding(4)
        Me.AnalT9KryptonTextBox.Name = "AnalT9KryptonTextBox"
        Me.AnalT9KryptonTextBox.Size = New System.Drawing.Size(133, 23)
        Me.AnalT9KryptonTextBox.TabIndex = 16
        Me.AnalT9KryptonTextBox.WordWrap = False
        '
        'KQueryLink9
        '
        Me.KQueryLink9.BackColor = System.Drawing.Color.Transparent
        Me.KQueryLink9.DescriptionLabel = Nothing
        Me.KQueryLink9.LinkLabel = AnalT8Label
        Me.KQueryLink9.LinkSourceCode = "T8"
        Me.KQueryLink9.LinkTextBox = Me.AnalT8KryptonTextBox
        Me.KQueryLink9.Location = New System.Drawing.Point(1155, 362)
        Me.KQueryLink9.Margin = New System.Windows.Forms.Padding(5)
        Me.KQueryLink9.Name = "KQueryLink9"
        Me.KQueryLink9.Prompt = ""
        Me.KQueryLink9.Size = New System.Drawing.Size(33, 27)
        Me.KQueryLink9.TabIndex = 37
        Me.KQueryLink9.TabStop = False
        '
        'AnalT8KryptonTextBox
        '
        Me.AnalT8KryptonTextBox.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.DIBindingSource, "AnalT8", True))
        Me.AnalT8KryptonTextBox.Location = New System.Drawing.Point(1013, 363)
        Me.AnalT8KryptonTextBox.Margin = New System.Windows.Forms.Padding(4)
        Me.AnalT8KryptonTextBox.Name = "AnalT8KryptonTextBox"
        Me.AnalT8KryptonTextBox.Size = New System.Drawing.Size(133, 23)
        Me.AnalT8KryptonTextBox.TabIndex = 15
        Me.AnalT8KryptonTextBox.WordWrap = False
        '
        'KQueryLink8
        '
        Me.KQueryLink8.BackColor = System.Drawing.Color.Transparent
        Me.KQueryLink8.DescriptionLabel = Nothing
        Me.KQueryLink8.LinkLabel = AnalT7Label
        Me.KQueryLink8.LinkSourceCode = "T7"
        Me.KQueryLink8.LinkTextBox = Me.AnalT7KryptonTextBox
        Me.KQueryLink8.Location = New System.Drawing.Point(1155, 329)
        Me.KQueryLink8.Margin = New System.Windows.Forms.Padding(5)
        Me.KQueryLink8.Name = "KQueryLink8"
        Me.KQueryLink8.Prompt = ""
        Me.KQueryLink8.Size = New System.Drawing.Size(33, 27)
        Me.KQueryLink8.TabIndex = 37
        Me.KQueryLink8.TabStop = False
        '
        'AnalT7KryptonTextBox
        '
        Me.AnalT7KryptonTextBox.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.DIBindingSource, "AnalT7", True))
        Me.AnalT7KryptonTextBox.Location = New System.Drawing.Point(1013, 330)
        Me.AnalT7KryptonTextBox.Margin = New System.Windows.Forms.Padding(4)
        Me.AnalT7KryptonTextBox.Name = "AnalT7KryptonTextBox"
        Me.AnalT7KryptonTextBox.Size = New System.Drawing.Size(133, 23)
        Me.AnalT7KryptonTextBox.TabIndex = 14
        Me.AnalT7KryptonTextBox.WordWrap = False
        '
        'KQueryLink7
        '
        Me.KQueryLink7.BackColor = System.Drawing.Color.Transparent
        Me.KQueryLink7.DescriptionLabel = Nothing
        Me.KQueryLink7.LinkLabel = AnalT6Label
        Me.KQueryLink7.LinkSourceCode = "T6"
        Me.KQueryLink7.LinkTextBox = Me.AnalT6KryptonTextBox
        Me.KQueryLink7.Location = New System.Drawing.Point(1155, 295)
        Me.KQueryLink7.Margin = New System.Windows.Forms.Padding(5)
        Me.KQueryLink7.Name = "KQueryLink7"
        Me.KQueryLink7.Prompt = ""
        Me.KQueryLink7.Size = New System.Drawing.Size(33, 27)
        Me.KQueryLink7.TabIndex = 37
        Me.KQueryLink7.TabStop = False
        '
        'AnalT6KryptonTextBox
        '
        Me.AnalT6KryptonTextBox.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.DIBindingSource, "AnalT6", True))
        Me.AnalT6KryptonTextBox.Location = New System.Drawing.Point(1013, 297)
        Me.AnalT6KryptonTextBox.Margin = New System.Windows.Forms.Padding(4)
        Me.AnalT6KryptonTextBox.Name = "AnalT6KryptonTextBox"
        Me.AnalT6KryptonTextBox.Size = New System.Drawing.Size(133, 23)
        Me.AnalT6KryptonTextBox.TabIndex = 13
        Me.AnalT6KryptonTextBox.WordWrap = False
        '
        'KQueryLink6
        '
        Me.KQueryLink6.BackColor = System.Drawing.Color.Transparent
        Me.KQueryLink6.DescriptionLabel = Nothing
        Me.KQueryLink6.LinkLabel = AnalT5Label
        Me.KQueryLink6.LinkSourceCode = "T5"
        Me.KQueryLink6.LinkTextBox = Me.AnalT5KryptonTextBox
        Me.KQueryLink6.Location = New System.Drawing.Point(1155, 262)
        Me.KQueryLink6.Margin = New System.Windows.Forms.Padding(5)
        Me.KQueryLink6.Name = "KQueryLink6"
        Me.KQueryLink6.Prompt = ""
        Me.KQueryLink6.Size = New System.Drawing.Size(33, 27)
        Me.KQueryLink6.TabIndex = 37
        Me.KQueryLink6.TabStop = False
        '
        'AnalT5KryptonTextBox
        '
        Me.AnalT5KryptonTextBox.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.DIBindingSource, "AnalT5", True))
        Me.AnalT5KryptonTextBox.Location = New System.Drawing.Point(1013, 263)
        Me.AnalT5KryptonTextBox.Margin = New System.Windows.Forms.Padding(4)
        Me.AnalT5KryptonTextBox.Name = "AnalT5KryptonTextBox"
        Me.AnalT5KryptonTextBox.Size = New System.Drawing.Size(133, 23)
        Me.AnalT5KryptonTextBox.TabIndex = 12
        Me.AnalT5KryptonTextBox.WordWrap = False
        '
        'KQueryLink5
        '
        Me.KQueryLink5.BackColor = System.Drawing.Color.Transparent
        Me.KQueryLink5.DescriptionLabel = Nothing
        Me.KQueryLink5.LinkLabel = AnalT4Label
        Me.KQueryLink5.LinkSourceCode = "T4"
        Me.KQueryLink5.LinkTextBox = Me.AnalT4KryptonTextBox
        Me.KQueryLink5.Location = New System.Drawing.Point(1155, 229)
        Me.KQueryLink5.Margin = New System.Windows.Forms.Padding(5)
        Me.KQueryLink5.Name = "KQueryLink5"
        Me.KQueryLink5.Prompt = ""
        Me.KQueryLink5.Size = New System.Drawing.Size(33, 27)
        Me.KQueryLink5.TabIndex = 37
        Me.KQueryLink5.TabStop = False
        '
        'AnalT4KryptonTextBox
        '
        Me.AnalT4KryptonTextBox.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.DIBindingSource, "AnalT4", True))
        Me.AnalT4KryptonTextBox.Location = New System.Drawing.Point(1013, 230)
        Me.AnalT4KryptonTextBox.Margin = New System.Windows.Forms.Padding(4)
        Me.AnalT4KryptonTextBox.Name = "AnalT4KryptonTextBox"
        Me.AnalT4KryptonTextBox.Size = New System.Drawing.Size(133, 23)
        Me.AnalT4KryptonTextBox.TabIndex = 11
        Me.AnalT4KryptonTextBox.WordWrap = False
        '
        'KQueryLink4
        '
        Me.KQueryLink4.BackColor = System.Drawing.Color.Transparent
        Me.KQueryLink4.DescriptionLabel = Nothing
        Me.KQueryLink4.LinkLabel = AnalT3Label
        Me.KQueryLink4.LinkSourceCode = "T3"
        Me.KQueryLink4.LinkTextBox = Me.AnalT3KryptonTextBox
        Me.KQueryLink4.Location = New System.Drawing.Point(1155, 196)
        Me.KQueryLink4.Margin = New System.Windows.Forms.Padding(5)
        Me.KQueryLink4.Name = "KQueryLink4"
        Me.KQueryLink4.Prompt = ""
        Me.KQueryLink4.Size = New System.Drawing.Size(33, 27)
        Me.KQueryLink4.TabIndex = 37
        Me.KQueryLink4.TabStop = False
        '
        'AnalT3KryptonTextBox
        '
        Me.AnalT3KryptonTextBox.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.DIBindingSource, "AnalT3", True))
        Me.AnalT3KryptonTextBox.Location = New System.Drawing.Point(1013, 197)
        Me.AnalT3KryptonTextBox.Margin = New System.Windows.Forms.Padding(4)
        Me.AnalT3KryptonTextBox.Name = "AnalT3KryptonTextBox"
        Me.AnalT3KryptonTextBox.Size = New System.Drawing.Size(133, 23)
        Me.AnalT3KryptonTextBox.TabIndex = 10
        Me.AnalT3KryptonTextBox.WordWrap = False
        '
        'KQueryLink3
        '
        Me.KQueryLink3.BackColor = System.Drawing.Color.Transparent
        Me.KQueryLink3.DescriptionLabel = Nothing
        Me.KQueryLink3.LinkLabel = AnalT2Label
        Me.KQueryLink3.LinkSourceCode = "T2"
        Me.KQueryLink3.LinkTextBox = Me.AnalT2KryptonTextBox
        Me.KQueryLink3.Location = New System.Drawing.Point(1155, 162)
        Me.KQueryLink3.Margin = New System.Windows.Forms.Padding(5)
        Me.KQueryLink3.Name = "KQueryLink3"
        Me.KQueryLink3.Prompt = ""
        Me.KQueryLink3.Size = New System.Drawing.Size(33, 27)
        Me.KQueryLink3.TabIndex = 37
        Me.KQueryLink3.TabStop = False
        '
        'AnalT2KryptonTextBox
        '
        Me.AnalT2KryptonTextBox.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.DIBindingSource, "AnalT2", True))
        Me.AnalT2KryptonTextBox.Location = New System.Drawing.Point(1013, 164)
        Me.AnalT2KryptonTextBox.Margin = New System.Windows.Forms.Padding(4)
        Me.AnalT2KryptonTextBox.Name = "AnalT2KryptonTextBox"
        Me.AnalT2KryptonTextBox.Size = New System.Drawing.Size(133, 23)
        Me.AnalT2KryptonTextBox.TabIndex = 9
        Me.AnalT2KryptonTextBox.WordWrap = False
        '
        'KQueryLink2
        '
        Me.KQueryLink2.BackColor = System.Drawing.Color.Transparent
        Me.KQueryLink2.DescriptionLabel = Nothing
        Me.KQueryLink2.LinkLabel = AnalT1Label
        Me.KQueryLink2.LinkSourceCode = "T1"
        Me.KQueryLink2.LinkTextBox = Me.AnalT1KryptonTextBox
        Me.KQueryLink2.Location = New System.Drawing.Point(1155, 132)
        Me.KQueryLink2.Margin = New System.Windows.Forms.Padding(5)
        Me.KQueryLink2.Name = "KQueryLink2"
        Me.KQueryLink2.Prompt = ""
        Me.KQueryLink2.Size = New System.Drawing.Size(33, 27)
        Me.KQueryLink2.TabIndex = 37
        Me.KQueryLink2.TabStop = False
        '
        'AnalT1KryptonTextBox
        '
        Me.AnalT1KryptonTextBox.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.DIBindingSource, "AnalT1", True))
        Me.AnalT1KryptonTextBox.Location = New System.Drawing.Point(1013, 130)
        Me.AnalT1KryptonTextBox.Margin = New System.Windows.Forms.Padding(4)
        Me.AnalT1KryptonTextBox.Name = "AnalT1KryptonTextBox"
        Me.AnalT1KryptonTextBox.Size = New System.Drawing.Size(133, 23)
        Me.AnalT1KryptonTextBox.TabIndex = 8
        Me.AnalT1KryptonTextBox.WordWrap = False
        '
        'KQueryLink1
        '
        Me.KQueryLink1.BackColor = System.Drawing.Color.Transparent
        Me.KQueryLink1.DescriptionLabel = Nothing
        Me.KQueryLink1.LinkLabel = AnalT0Label
        Me.KQueryLink1.LinkSourceCode = "T0"
        Me.KQueryLink1.LinkTextBox = Me.AnalT0KryptonTextBox
        Me.KQueryLink1.Location = New System.Drawing.Point(1155, 97)
        Me.KQueryLink1.Margin = New System.Windows.Forms.Padding(5)
        Me.KQueryLink1.Name = "KQueryLink1"
        Me.KQueryLink1.Prompt = ""
        Me.KQueryLink1.Size = New System.Drawing.Size(33, 27)
        Me.KQueryLink1.TabIndex = 37
        Me.KQueryLink1.TabStop = False
        '
        'AnalT0KryptonTextBox
        '
        Me.AnalT0KryptonTextBox.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.DIBindingSource, "AnalT0", True))
        Me.AnalT0KryptonTextBox.Location = New System.Drawing.Point(1013, 97)
        Me.AnalT0KryptonTextBox.Margin = New System.Windows.Forms.Padding(4)
        Me.AnalT0KryptonTextBox.Name = "AnalT0KryptonTextBox"
        Me.AnalT0KryptonTextBox.Size = New System.Drawing.Size(133, 23)
        Me.AnalT0KryptonTextBox.TabIndex = 7
        Me.AnalT0KryptonTextBox.WordWrap = False
        '
        'TreferenceKryptonTextBox
        '
        Me.TreferenceKryptonTextBox.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.DIBindingSource, "Treference", True))
        Me.TreferenceKryptonTextBox.Location = New System.Drawing.Point(265, 59)
        Me.TreferenceKryptonTextBox.Margin = New System.Windows.Forms.Padding(4)
        Me.TreferenceKryptonTextBox.Name = "TreferenceKryptonTextBox"
        Me.TreferenceKryptonTextBox.Size = New System.Drawing.Size(133, 23)
        Me.TreferenceKryptonTextBox.TabIndex = 1
        '
        'ErrorProvider1
        '
        Me.ErrorProvider1.ContainerControl = Me
        Me.ErrorProvider1.DataSource = Me.DIBindingSource
        Me.ErrorProvider1.RightToLeft = True
        '
        'DisposeAsset
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1241, 559)
        Me.Controls.Add(Me.KryptonPanel)
        Me.KeyPreview = True
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.Name = "DisposeAsset"
        Me.Text = "Dispose Assets"
        CType(Me.KryptonPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.KryptonPanel.ResumeLayout(False)
        Me.KryptonPanel.PerformLayout()
        CType(Me.DIBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TransDateKryptonTextBox As ComponentFactory.Krypton.Toolkit.KryptonTextBox
    Friend WithEvents AnalT9KryptonTextBox As ComponentFactory.Krypton.Toolkit.KryptonTextBox
    Friend WithEvents AnalT8KryptonTextBox As ComponentFactory.Krypton.Toolkit.KryptonTextBox
    Friend WithEvents AnalT7KryptonTextBox As ComponentFactory.Krypton.Toolkit.KryptonTextBox
    Friend WithEvents AnalT6KryptonTextBox As ComponentFactory.Krypton.Toolkit.KryptonTextBox
    Friend WithEvents AnalT5KryptonTextBox As ComponentFactory.Krypton.Toolkit.KryptonTextBox
    Friend WithEvents AnalT4KryptonTextBox As ComponentFactory.Krypton.Toolkit.KryptonTextBox
    Friend WithEvents AnalT2KryptonTextBox As ComponentFactory.Krypton.Toolkit.KryptonTextBox
    Friend WithEvents AnalT3KryptonTextBox As ComponentFactory.Krypton.Toolkit.KryptonTextBox
    Friend WithEvents AnalT1KryptonTextBox As ComponentFactory.Krypton.Toolkit.KryptonTextBox
    Friend WithEvents AnalT0KryptonTextBox As ComponentFactory.Krypton.Toolkit.KryptonTextBox
    Friend WithEvents KQueryLink10 As velvatix.UI.QueryLink
    Friend WithEvents KQueryLink9 As velvatix.UI.QueryLink
    Friend WithEvents KQueryLink8 As velvatix.UI.QueryLink
    Friend WithEvents KQueryLink7 As velvatix.UI.QueryLink
    Friend WithEvents KQueryLink6 As velvatix.UI.QueryLink
    Friend WithEvents KQueryLink5 As velvatix.UI.QueryLink
    Friend WithEvents KQueryLink4 As velvatix.UI.QueryLink
    Friend WithEvents KQueryLink3 As velvatix.UI.QueryLink
    Friend WithEvents KQueryLink2 As velvatix.UI.QueryLink
    Friend WithEvents KQueryLink1 As velvatix.UI.QueryLink
    Friend WithEvents KQueryLink11 As velvatix.UI.QueryLink
    Friend WithEvents TreferenceKryptonTextBox As ComponentFactory.Krypton.Toolkit.KryptonTextBox
    Friend WithEvents ErrorProvider1 As System.Windows.Forms.ErrorProvider
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents StatusLabel As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents btnRun As ComponentFactory.Krypton.Toolkit.KryptonButton
    Friend WithEvents PlDisposalAccountKryptonTextBox As ComponentFactory.Krypton.Toolkit.KryptonTextBox
    Friend WithEvents DIBindingSource As System.Windows.Forms.BindingSource
    Friend WithEvents DisposalSuspenseAccountKryptonTextBox As ComponentFactory.Krypton.Toolkit.KryptonTextBox
    Friend WithEvents DisposalPeriodToKryptonTextBox As ComponentFactory.Krypton.Toolkit.KryptonTextBox
    Friend WithEvents DisposalPeriodFromKryptonTextBox As ComponentFactory.Krypton.Toolkit.KryptonTextBox
    Friend WithEvents QueryLink1 As velvatix.UI.QueryLink
    Friend WithEvents DisposalSuspenseAccountLabel1 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents PlDisposalAccountLabel1 As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents KryptonBorderEdge3 As ComponentFactory.Krypton.Toolkit.KryptonBorderEdge
    Friend WithEvents ANAL_Consolidation As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents TdateLink As velvatix.UI.CalendarLink
    Friend WithEvents QueryRange10 As velvatix.UI.QueryRange
    Friend WithEvents BindingSourceRefresh1 As Csla.Windows.BindingSourceRefresh
    Friend WithEvents KryptonBorderEdge2 As ComponentFactory.Krypton.Toolkit.KryptonBorderEdge
    Friend WithEvents KryptonBorderEdge1 As ComponentFactory.Krypton.Toolkit.KryptonBorderEdge
    Friend WithEvents lbLedgerAccounts As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents lbProcessingRange As ComponentFactory.Krypton.Toolkit.KryptonLabel
End Class
