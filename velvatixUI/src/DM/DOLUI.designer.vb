Namespace DM
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DOLUI
    Inherits velvatix.UI.UIGenPart
    
    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim DolIdLabel As ComponentFactory.Krypton.Toolkit.KryptonLabel
        Dim DocIdLabel As ComponentFactory.Krypton.Toolkit.KryptonLabel
        Dim ReferenceLabel As ComponentFactory.Krypton.Toolkit.KryptonLabel
        Dim AnalD0Label As ComponentFactory.Krypton.Toolkit.KryptonLinkLabel
        Dim AnalD1Label As ComponentFactory.Krypton.Toolkit.KryptonLinkLabel
        Dim AnalD2Label As ComponentFactory.Krypton.Toolkit.KryptonLinkLabel
        Dim AnalD3Label As ComponentFactory.Krypton.Toolkit.KryptonLinkLabel
        Dim AnalD4Label As ComponentFactory.Krypton.Toolkit.KryptonLinkLabel
        Dim AnalD5Label As ComponentFactory.Krypton.Toolkit.KryptonLinkLabel
        Dim AnalD6Label As ComponentFactory.Krypton.Toolkit.KryptonLinkLabel
        Dim AnalD7Label As ComponentFactory.Krypton.Toolkit.KryptonLinkLabel
        Dim AnalD8Label As ComponentFactory.Krypton.Toolkit.KryptonLinkLabel
        Dim AnalD9Label As ComponentFactory.Krypton.Toolkit.KryptonLinkLabel
        Dim TransTypeLabel As ComponentFactory.Krypton.Toolkit.KryptonLabel
        Me.DOLBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.IdTextBox = New ComponentFactory.Krypton.Toolkit.KryptonTextBox
        Me.DocIdTextBox = New ComponentFactory.Krypton.Toolkit.KryptonTextBox
        Me.ReferenceTextBox = New ComponentFactory.Krypton.Toolkit.KryptonTextBox
        Me.TitleTextBox = New ComponentFactory.Krypton.Toolkit.KryptonTextBox
        Me.TransTypeTextBox = New ComponentFactory.Krypton.Toolkit.KryptonTextBox
        Me.AnalD0TextBox = New ComponentFactory.Krypton.Toolkit.KryptonTextBox
        Me.AnalD1TextBox = New ComponentFactory.Krypton.Toolkit.KryptonTextBox
        Me.AnalD2TextBox = New ComponentFactory.Krypton.Toolkit.KryptonTextBox
        Me.AnalD3TextBox = New ComponentFactory.Krypton.Toolkit.KryptonTextBox
        Me.AnalD4TextBox = New ComponentFactory.Krypton.Toolkit.KryptonTextBox
        Me.AnalD5TextBox = New ComponentFactory.Krypton.Toolkit.KryptonTextBox
        Me.AnalD6TextBox = New ComponentFactory.Krypton.Toolkit.KryptonTextBox
        Me.AnalD7TextBox = New ComponentFactory.Krypton.Toolkit.KryptonTextBox
        Me.AnalD8TextBox = New ComponentFactory.Krypton.Toolkit.KryptonTextBox
        Me.AnalD9TextBox = New ComponentFactory.Krypton.Toolkit.KryptonTextBox
        Me.ErrorProvider1 = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.QueryLink1 = New velvatix.UI.QueryLink
        Me.QueryLink2 = New velvatix.UI.QueryLink
        Me.QueryLink3 = New velvatix.UI.QueryLink
        Me.QueryLink4 = New velvatix.UI.QueryLink
        Me.QueryLink5 = New velvatix.UI.QueryLink
        Me.QueryLink6 = New velvatix.UI.QueryLink
        Me.QueryLink7 = New velvatix.UI.QueryLink
        Me.QueryLink8 = New velvatix.UI.QueryLink
        Me.QueryLink9 = New velvatix.UI.QueryLink
        Me.QueryLink10 = New velvatix.UI.QueryLink
        Me.QueryLink11 = New velvatix.UI.QueryLink
        Me.readonly1 = New System.Windows.Forms.Panel
        Me.readonly2 = New System.Windows.Forms.Panel
        Me.SoftCopy = New ComponentFactory.Krypton.Toolkit.KryptonLabel
        Me.KryptonBorderEdge1 = New ComponentFactory.Krypton.Toolkit.KryptonBorderEdge
        Me.LinkWithReference = New ComponentFactory.Krypton.Toolkit.KryptonLabel
        Me.KryptonBorderEdge2 = New ComponentFactory.Krypton.Toolkit.KryptonBorderEdge
        Me.btnView = New ComponentFactory.Krypton.Toolkit.KryptonButton
        DolIdLabel = New ComponentFactory.Krypton.Toolkit.KryptonLabel
        DocIdLabel = New ComponentFactory.Krypton.Toolkit.KryptonLabel
        ReferenceLabel = New ComponentFactory.Krypton.Toolkit.KryptonLabel
        TransTypeLabel = New ComponentFactory.Krypton.Toolkit.KryptonLabel
        AnalD0Label = New ComponentFactory.Krypton.Toolkit.KryptonLinkLabel
        AnalD1Label = New ComponentFactory.Krypton.Toolkit.KryptonLinkLabel
        AnalD2Label = New ComponentFactory.Krypton.Toolkit.KryptonLinkLabel
        AnalD3Label = New ComponentFactory.Krypton.Toolkit.KryptonLinkLabel
        AnalD4Label = New ComponentFactory.Krypton.Toolkit.KryptonLinkLabel
        AnalD5Label = New ComponentFactory.Krypton.Toolkit.KryptonLinkLabel
        AnalD6Label = New ComponentFactory.Krypton.Toolkit.KryptonLinkLabel
        AnalD7Label = New ComponentFactory.Krypton.Toolkit.KryptonLinkLabel
        AnalD8Label = New ComponentFactory.Krypton.Toolkit.KryptonLinkLabel
        AnalD9Label = New ComponentFactory.Krypton.Toolkit.KryptonLinkLabel
        CType(Me.WP, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.WP.SuspendLayout()
        CType(Me.Part, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Part.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Part.Panel.SuspendLayout()
        Me.Part.SuspendLayout()
        CType(Me.DOLBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.readonly1.SuspendLayout()
        Me.readonly2.SuspendLayout()
        Me.SuspendLayout()
        '
        'WP
        '
        Me.WP.Controls.Add(Me.btnView)
        Me.WP.Controls.Add(Me.KryptonBorderEdge2)
        Me.WP.Controls.Add(Me.KryptonBorderEdge1)
        Me.WP.Controls.Add(Me.LinkWithReference)
        Me.WP.Controls.Add(Me.SoftCopy)
        Me.WP.Controls.Add(Me.readonly2)
        Me.WP.Controls.Add(Me.readonly1)
        Me.WP.Controls.Add(Me.QueryLink11)
        Me.WP.Controls.Add(Me.QueryLink10)
        Me.WP.Controls.Add(Me.QueryLink9)
        Me.WP.Controls.Add(Me.QueryLink8)
        Me.WP.Controls.Add(Me.QueryLink7)
        Me.WP.Controls.Add(Me.QueryLink6)
        Me.WP.Controls.Add(Me.QueryLink5)
        Me.WP.Controls.Add(Me.QueryLink4)
        Me.WP.Controls.Add(Me.QueryLink3)
        Me.WP.Controls.Add(Me.QueryLink2)
        Me.WP.Controls.Add(Me.QueryLink1)
        Me.WP.Controls.Add(AnalD9Label)
        Me.WP.Controls.Add(Me.AnalD9TextBox)
        Me.WP.Controls.Add(AnalD8Label)
        Me.WP.Controls.Add(Me.AnalD8TextBox)
        Me.WP.Controls.Add(AnalD7Label)
        Me.WP.Controls.Add(Me.AnalD7TextBox)
        Me.WP.Controls.Add(AnalD6Label)
        Me.WP.Controls.Add(Me.AnalD6TextBox)
        Me.WP.Controls.Add(AnalD5Label)
        Me.WP.Controls.Add(Me.AnalD5TextBox)
        Me.WP.Controls.Add(AnalD4Label)
        Me.WP.Controls.Add(Me.AnalD4TextBox)
        Me.WP.Controls.Add(AnalD3Label)
        Me.WP.Controls.Add(Me.AnalD3TextBox)
        Me.WP.Controls.Add(AnalD2Label)
        Me.WP.Controls.Add(Me.AnalD2TextBox)
        Me.WP.Controls.Add(AnalD1Label)
        Me.WP.Controls.Add(Me.AnalD1TextBox)
        Me.WP.Controls.Add(AnalD0Label)
        Me.WP.Controls.Add(Me.AnalD0TextBox)
        Me.WP.Controls.Add(TransTypeLabel)
        Me.WP.Controls.Add(Me.TransTypeTextBox)
        Me.WP.Controls.Add(ReferenceLabel)
        Me.WP.Controls.Add(Me.ReferenceTextBox)
        Me.WP.Controls.Add(DocIdLabel)
        Me.WP.Controls.Add(Me.DocIdTextBox)
        Me.WP.Controls.Add(DolIdLabel)
        '
        'Part
        '
        Me.Part.ValuesPrimary.Description = ""
        Me.Part.ValuesPrimary.Heading = "Heading"
        Me.Part.ValuesPrimary.Image = Nothing
        Me.Part.ValuesPrimary.ImageTransparentColor = System.Drawing.Color.White
        Me.Part.ValuesSecondary.Description = ""
        Me.Part.ValuesSecondary.Heading = "Description"
        Me.Part.ValuesSecondary.Image = Nothing
        '
        'DolIdLabel
        '
        DolIdLabel.Location = New System.Drawing.Point(50, 32)
        DolIdLabel.Name = "DolIdLabel"
        DolIdLabel.Size = New System.Drawing.Size(27, 20)
        DolIdLabel.TabIndex = 0
        DolIdLabel.Text = "Id:"
        DolIdLabel.Values.ExtraText = ""
        DolIdLabel.Values.Image = Nothing
        DolIdLabel.Values.Text = "Id:"
        '
        'DocIdLabel
        '
        DocIdLabel.Location = New System.Drawing.Point(49, 137)
        DocIdLabel.Name = "DocIdLabel"
        DocIdLabel.Size = New System.Drawing.Size(57, 20)
        DocIdLabel.TabIndex = 2
        DocIdLabel.Text = "Doc Id:"
        DocIdLabel.Values.ExtraText = ""
        DocIdLabel.Values.Image = Nothing
        DocIdLabel.Values.Text = "Doc Id:"
        '
        'ReferenceLabel
        '
        ReferenceLabel.Location = New System.Drawing.Point(49, 243)
        ReferenceLabel.Name = "ReferenceLabel"
        ReferenceLabel.Size = New System.Drawing.Size(82, 20)
        ReferenceLabel.TabIndex = 4
        ReferenceLabel.Text = "Reference:"
        ReferenceLabel.Values.ExtraText = ""
        ReferenceLabel.Values.Image = Nothing
        ReferenceLabel.Values.Text = "Reference:"
        '
        'TransTypeLabel
        '
        TransTypeLabel.Location = New System.Drawing.Point(47, 275)
        TransTypeLabel.Name = "TransTypeLabel"
        TransTypeLabel.Size = New System.Drawing.Size(88, 20)
        TransTypeLabel.TabIndex = 7
        TransTypeLabel.Text = "Trans Type:"
        TransTypeLabel.Values.ExtraText = ""
        TransTypeLabel.Values.Image = Nothing
        TransTypeLabel.Values.Text = "Trans Type:"
        '
        'AnalD0Label
        '
        AnalD0Label.Location = New System.Drawing.Point(50, 317)
        AnalD0Label.Name = "AnalD0Label"
        AnalD0Label.Size = New System.Drawing.Size(66, 20)
        AnalD0Label.TabIndex = 9
        AnalD0Label.Text = "Anal D0:"
        AnalD0Label.UseMnemonic = False
        AnalD0Label.Values.ExtraText = ""
        AnalD0Label.Values.Image = Nothing
        AnalD0Label.Values.Text = "Anal D0:"
        '
        'AnalD1Label
        '
        AnalD1Label.Location = New System.Drawing.Point(50, 344)
        AnalD1Label.Name = "AnalD1Label"
        AnalD1Label.Size = New System.Drawing.Size(66, 20)
        AnalD1Label.TabIndex = 11
        AnalD1Label.Text = "Anal D1:"
        AnalD1Label.UseMnemonic = False
        AnalD1Label.Values.ExtraText = ""
        AnalD1Label.Values.Image = Nothing
        AnalD1Label.Values.Text = "Anal D1:"
        '
        'AnalD2Label
        '
        AnalD2Label.Location = New System.Drawing.Point(50, 369)
        AnalD2Label.Name = "AnalD2Label"
        AnalD2Label.Size = New System.Drawing.Size(66, 20)
        AnalD2Label.TabIndex = 13
        AnalD2Label.Text = "Anal D2:"
        AnalD2Label.UseMnemonic = False
        AnalD2Label.Values.ExtraText = ""
        AnalD2Label.Values.Image = Nothing
        AnalD2Label.Values.Text = "Anal D2:"
        '
        'AnalD3Label
        '
        AnalD3Label.Location = New System.Drawing.Point(50, 395)
        AnalD3Label.Name = "AnalD3Label"
        AnalD3Label.Size = New System.Drawing.Size(66, 20)
        AnalD3Label.TabIndex = 15
        AnalD3Label.Text = "Anal D3:"
        AnalD3Label.UseMnemonic = False
        AnalD3Label.Values.ExtraText = ""
        AnalD3Label.Values.Image = Nothing
        AnalD3Label.Values.Text = "Anal D3:"
        '
        'AnalD4Label
        '
        AnalD4Label.Location = New System.Drawing.Point(50, 421)
        AnalD4Label.Name = "AnalD4Label"
        AnalD4Label.Size = New System.Drawing.Size(66, 20)
        AnalD4Label.TabIndex = 17
        AnalD4Label.Text = "Anal D4:"
        AnalD4Label.UseMnemonic = False
        AnalD4Label.Values.ExtraText = ""
        AnalD4Label.Values.Image = Nothing
        AnalD4Label.Values.Text = "Anal D4:"
        '
        'AnalD5Label
        '
        AnalD5Label.Location = New System.Drawing.Point(494, 315)
        AnalD5Label.Name = "AnalD5Label"
        AnalD5Label.Size = New System.Drawing.Size(66, 20)
        AnalD5Label.TabIndex = 19
        AnalD5Label.Text = "Anal D5:"
        AnalD5Label.UseMnemonic = False
        AnalD5Label.Values.ExtraText = ""
        AnalD5Label.Values.Image = Nothing
        AnalD5Label.Values.Text = "Anal D5:"
        '
        'AnalD6Label
        '
        AnalD6Label.Location = New System.Drawing.Point(494, 341)
        AnalD6Label.Name = "AnalD6Label"
        AnalD6Label.Size = New System.Drawing.Size(66, 20)
        AnalD6Label.TabIndex = 21
        AnalD6Label.Text = "Anal D6:"
        AnalD6Label.UseMnemonic = False
        AnalD6Label.Values.ExtraText = ""
        AnalD6Label.Values.Image = Nothing
        AnalD6Label.Values.Text = "Anal D6:"
        '
        'AnalD7Label
        '
        AnalD7Label.Location = New System.Drawing.Point(494, 367)
        AnalD7Label.Name = "AnalD7Label"
        AnalD7Label.Size = New System.Drawing.Size(66, 20)
        AnalD7Label.TabIndex = 23
        AnalD7Label.Text = "Anal D7:"
        AnalD7Label.UseMnemonic = False
        AnalD7Label.Values.ExtraText = ""
        AnalD7Label.Values.Image = Nothing
        AnalD7Label.Values.Text = "Anal D7:"
        '
        'AnalD8Label
        '
        AnalD8Label.Location = New System.Drawing.Point(494, 393)
        AnalD8Label.Name = "AnalD8Label"
        AnalD8Label.Size = New System.Drawing.Size(66, 20)
        AnalD8Label.TabIndex = 25
        AnalD8Label.Text = "Anal D8:"
        AnalD8Label.UseMnemonic = False
        AnalD8Label.Values.ExtraText = ""
        AnalD8Label.Values.Image = Nothing
        AnalD8Label.Values.Text = "Anal D8:"
        '
        'AnalD9Label
        '
        AnalD9Label.Location = New System.Drawing.Point(494, 419)
        AnalD9Label.Name = "AnalD9Label"
        AnalD9Label.Size = New System.Drawing.Size(66, 20)
        AnalD9Label.TabIndex = 27
        AnalD9Label.Text = "Anal D9:"
        AnalD9Label.UseMnemonic = False
        AnalD9Label.Values.ExtraText = ""
        AnalD9Label.Values.Image = Nothing
        AnalD9Label.Values.Text = "Anal D9:"
        '
        'DOLBindingSource
        '
        Me.DOLBindingSource.DataSource = GetType(velvatix.BO.DM.DOL)
        '
        'IdTextBox
        '
        Me.IdTextBox.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.DOLBindingSource, "Id", True))
        Me.IdTextBox.Location = New System.Drawing.Point(6, 9)
        Me.IdTextBox.Name = "IdTextBox"
        Me.IdTextBox.Size = New System.Drawing.Size(100, 23)
        Me.IdTextBox.TabIndex = 0
        '
        'DocIdTextBox
        '
        Me.DocIdTextBox.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.DOLBindingSource, "DocId", True))
        Me.DocIdTextBox.Location = New System.Drawing.Point(253, 136)
        Me.DocIdTextBox.Name = "DocIdTextBox"
        Me.DocIdTextBox.Size = New System.Drawing.Size(100, 23)
        Me.DocIdTextBox.TabIndex = 1
        '
        'ReferenceTextBox
        '
        Me.ReferenceTextBox.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.DOLBindingSource, "Reference", True))
        Me.ReferenceTextBox.Location = New System.Drawing.Point(253, 245)
        Me.ReferenceTextBox.MaxLength = 30
        Me.ReferenceTextBox.Name = "ReferenceTextBox"
        Me.ReferenceTextBox.Size = New System.Drawing.Size(293, 23)
        Me.ReferenceTextBox.TabIndex = 3
        '
        'TitleTextBox
        '
        Me.TitleTextBox.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.DOLBindingSource, "Title", True))
        Me.TitleTextBox.Location = New System.Drawing.Point(3, 6)
        Me.TitleTextBox.Name = "TitleTextBox"
        Me.TitleTextBox.Size = New System.Drawing.Size(444, 23)
        Me.TitleTextBox.TabIndex = 0
        '
        'TransTypeTextBox
        '
        Me.TransTypeTextBox.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.DOLBindingSource, "TransType", True))
        Me.TransTypeTextBox.Location = New System.Drawing.Point(253, 274)
        Me.TransTypeTextBox.Name = "TransTypeTextBox"
        Me.TransTypeTextBox.Size = New System.Drawing.Size(100, 23)
        Me.TransTypeTextBox.TabIndex = 4
        '
        'AnalD0TextBox
        '
        Me.AnalD0TextBox.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.DOLBindingSource, "AnalD0", True))
        Me.AnalD0TextBox.Location = New System.Drawing.Point(253, 316)
        Me.AnalD0TextBox.Name = "AnalD0TextBox"
        Me.AnalD0TextBox.Size = New System.Drawing.Size(100, 23)
        Me.AnalD0TextBox.TabIndex = 5
        '
        'AnalD1TextBox
        '
        Me.AnalD1TextBox.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.DOLBindingSource, "AnalD1", True))
        Me.AnalD1TextBox.Location = New System.Drawing.Point(253, 342)
        Me.AnalD1TextBox.Name = "AnalD1TextBox"
        Me.AnalD1TextBox.Size = New System.Drawing.Size(100, 23)
        Me.AnalD1TextBox.TabIndex = 6
        '
        'AnalD2TextBox
        '
        Me.AnalD2TextBox.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.DOLBindingSource, "AnalD2", True))
        Me.AnalD2TextBox.Location = New System.Drawing.Point(253, 368)
        Me.AnalD2TextBox.Name = "AnalD2TextBox"
        Me.AnalD2TextBox.Size = New System.Drawing.Size(100, 23)
        Me.AnalD2TextBox.TabIndex = 7
        '
        'AnalD3TextBox
        '
        Me.AnalD3TextBox.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.DOLBindingSource, "AnalD3", True))
        Me.AnalD3TextBox.Location = New System.Drawing.Point(253, 394)
        Me.AnalD3TextBox.Name = "AnalD3TextBox"
        Me.AnalD3TextBox.Size = New System.Drawing.Size(100, 23)
        Me.AnalD3TextBox.TabIndex = 8
        '
        'AnalD4TextBox
        '
        Me.AnalD4TextBox.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.DOLBindingSource, "AnalD4", True))
        Me.AnalD4TextBox.Location = New System.Drawing.Point(253, 420)
        Me.AnalD4TextBox.Name = "AnalD4TextBox"
        Me.AnalD4TextBox.Size = New System.Drawing.Size(100, 23)
        Me.AnalD4TextBox.TabIndex = 9
        '
        'AnalD5TextBox
        '
        Me.AnalD5TextBox.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.DOLBindingSource, "AnalD5", True))
        Me.AnalD5TextBox.Location = New System.Drawing.Point(698, 314)
        Me.AnalD5TextBox.Name = "AnalD5TextBox"
        Me.AnalD5TextBox.Size = New System.Drawing.Size(100, 23)
        Me.AnalD5TextBox.TabIndex = 10
        '
        'AnalD6TextBox
        '
        Me.AnalD6TextBox.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.DOLBindingSource, "AnalD6", True))
        Me.AnalD6TextBox.Location = New System.Drawing.Point(698, 340)
        Me.AnalD6TextBox.Name = "AnalD6TextBox"
        Me.AnalD6TextBox.Size = New System.Drawing.Size(100, 23)
        Me.AnalD6TextBox.TabIndex = 11
        '
        'AnalD7TextBox
        '
        Me.AnalD7TextBox.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.DOLBindingSource, "AnalD7", True))
        Me.AnalD7TextBox.Location = New System.Drawing.Point(698, 366)
        Me.AnalD7TextBox.Name = "AnalD7TextBox"
        Me.AnalD7TextBox.Size = New System.Drawing.Size(100, 23)
        Me.AnalD7TextBox.TabIndex = 12
        '
        'AnalD8TextBox
        '
        Me.AnalD8TextBox.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.DOLBindingSource, "AnalD8", True))
        Me.AnalD8TextBox.Location = New System.Drawing.Point(698, 392)
        Me.AnalD8TextBox.Name = "AnalD8TextBox"
        Me.AnalD8TextBox.Size = New System.Drawing.Size(100, 23)
        Me.AnalD8TextBox.TabIndex = 13
        '
        'AnalD9TextBox
        '
        Me.AnalD9TextBox.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.DOLBindingSource, "AnalD9", True))
        Me.AnalD9TextBox.Location = New System.Drawing.Point(698, 418)
        Me.AnalD9TextBox.Name = "AnalD9TextBox"
        Me.AnalD9TextBox.Size = New System.Drawing.Size(100, 23)
        Me.AnalD9TextBox.TabIndex = 14
        '
        'ErrorProvider1
        '
        Me.ErrorProvider1.ContainerControl = Me
        Me.ErrorProvider1.DataSource = Me.DOLBindingSource
        Me.ErrorProvider1.RightToLeft = True
        '
        'QueryLink1
        '
        Me.QueryLink1.BackColor = System.Drawing.Color.Transparent
        Me.QueryLink1.DescriptionLabel = Nothing
        Me.QueryLink1.LinkLabel = Nothing
        Me.QueryLink1.LinkSourceCode = "DOC"
        Me.QueryLink1.LinkTextBox = Me.DocIdTextBox
        Me.QueryLink1.Location = New System.Drawing.Point(359, 136)
        Me.QueryLink1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.QueryLink1.Name = "QueryLink1"
        Me.QueryLink1.Prompt = ""
        Me.QueryLink1.Size = New System.Drawing.Size(25, 22)
        Me.QueryLink1.TabIndex = 29
        Me.QueryLink1.TabStop = False
        '
        'QueryLink2
        '
        Me.QueryLink2.BackColor = System.Drawing.Color.Transparent
        Me.QueryLink2.DescriptionLabel = Nothing
        Me.QueryLink2.LinkLabel = AnalD0Label
        Me.QueryLink2.LinkSourceCode = "D0"
        Me.QueryLink2.LinkTextBox = Me.AnalD0TextBox
        Me.QueryLink2.Location = New System.Drawing.Point(359, 314)
        Me.QueryLink2.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.QueryLink2.Name = "QueryLink2"
        Me.QueryLink2.Prompt = ""
        Me.QueryLink2.Size = New System.Drawing.Size(25, 22)
        Me.QueryLink2.TabIndex = 29
        Me.QueryLink2.TabStop = False
        '
        'QueryLink3
        '
        Me.QueryLink3.BackColor = System.Drawing.Color.Transparent
        Me.QueryLink3.DescriptionLabel = Nothing
        Me.QueryLink3.LinkLabel = AnalD1Label
        Me.QueryLink3.LinkSourceCode = "D1"
        Me.QueryLink3.LinkTextBox = Me.AnalD1TextBox
        Me.QueryLink3.Location = New System.Drawing.Point(359, 342)
        Me.QueryLink3.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.QueryLink3.Name = "QueryLink3"
        Me.QueryLink3.Prompt = ""
        Me.QueryLink3.Size = New System.Drawing.Size(25, 22)
        Me.QueryLink3.TabIndex = 29
        Me.QueryLink3.TabStop = False
        '
        'QueryLink4
        '
        Me.QueryLink4.BackColor = System.Drawing.Color.Transparent
        Me.QueryLink4.DescriptionLabel = Nothing
        Me.QueryLink4.LinkLabel = AnalD2Label
        Me.QueryLink4.LinkSourceCode = "D2"
        Me.QueryLink4.LinkTextBox = Me.AnalD2TextBox
        Me.QueryLink4.Location = New System.Drawing.Point(359, 366)
        Me.QueryLink4.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.QueryLink4.Name = "QueryLink4"
        Me.QueryLink4.Prompt = ""
        Me.QueryLink4.Size = New System.Drawing.Size(25, 22)
        Me.QueryLink4.TabIndex = 29
        Me.QueryLink4.TabStop = False
        '
        'QueryLink5
        '
        Me.QueryLink5.BackColor = System.Drawing.Color.Transparent
        Me.QueryLink5.DescriptionLabel = Nothing
        Me.QueryLink5.LinkLabel = AnalD3Label
        Me.QueryLink5.LinkSourceCode = "D3"
        Me.QueryLink5.LinkTextBox = Me.AnalD3TextBox
        Me.QueryLink5.Location = New System.Drawing.Point(359, 392)
        Me.QueryLink5.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.QueryLink5.Name = "QueryLink5"
        Me.QueryLink5.Prompt = ""
        Me.QueryLink5.Size = New System.Drawing.Size(25, 22)
        Me.QueryLink5.TabIndex = 29
        Me.QueryLink5.TabStop = False
        '
        'QueryLink6
        '
        Me.QueryLink6.BackColor = System.Drawing.Color.Transparent
        Me.QueryLink6.DescriptionLabel = Nothing
        Me.QueryLink6.LinkLabel = AnalD4Label
        Me.QueryLink6.LinkSourceCode = "D4"
        Me.QueryLink6.LinkTextBox = Me.AnalD4TextBox
        Me.QueryLink6.Location = New System.Drawing.Point(359, 420)
        Me.QueryLink6.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.QueryLink6.Name = "QueryLink6"
        Me.QueryLink6.Prompt = ""
        Me.QueryLink6.Size = New System.Drawing.Size(25, 22)
        Me.QueryLink6.TabIndex = 29
        Me.QueryLink6.TabStop = False
        '
        'QueryLink7
        '
        Me.QueryLink7.BackColor = System.Drawing.Color.Transparent
        Me.QueryLink7.DescriptionLabel = Nothing
        Me.QueryLink7.LinkLabel = AnalD5Label
        Me.QueryLink7.LinkSourceCode = "D5"
        Me.QueryLink7.LinkTextBox = Me.AnalD5TextBox
        Me.QueryLink7.Location = New System.Drawing.Point(804, 312)
        Me.QueryLink7.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.QueryLink7.Name = "QueryLink7"
        Me.QueryLink7.Prompt = ""
        Me.QueryLink7.Size = New System.Drawing.Size(25, 22)
        Me.QueryLink7.TabIndex = 29
        Me.QueryLink7.TabStop = False
        '
        'QueryLink8
        '
        Me.QueryLink8.BackColor = System.Drawing.Color.Transparent
        Me.QueryLink8.DescriptionLabel = Nothing
        Me.QueryLink8.LinkLabel = AnalD6Label
        Me.QueryLink8.LinkSourceCode = "D6"
        Me.QueryLink8.LinkTextBox = Me.AnalD6TextBox
        Me.QueryLink8.Location = New System.Drawing.Point(804, 338)
        Me.QueryLink8.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.QueryLink8.Name = "QueryLink8"
        Me.QueryLink8.Prompt = ""
        Me.QueryLink8.Size = New System.Drawing.Size(25, 22)
        Me.QueryLink8.TabIndex = 29
        Me.QueryLink8.TabStop = False
        '
        'QueryLink9
        '
        Me.QueryLink9.BackColor = System.Drawing.Color.Transparent
        Me.QueryLink9.DescriptionLabel = Nothing
        Me.QueryLink9.LinkLabel = AnalD7Label
        Me.QueryLink9.LinkSourceCode = "D7"
        Me.QueryLink9.LinkTextBox = Me.AnalD7TextBox
        Me.QueryLink9.Location = New System.Drawing.Point(804, 364)
        Me.QueryLink9.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.QueryLink9.Name = "QueryLink9"
        Me.QueryLink9.Prompt = ""
        Me.QueryLink9.Size = New System.Drawing.Size(25, 22)
        Me.QueryLink9.TabIndex = 29
        Me.QueryLink9.TabStop = False
        '
        'QueryLink10
        '
        Me.QueryLink10.BackColor = System.Drawing.Color.Transparent
        Me.QueryLink10.DescriptionLabel = Nothing
        Me.QueryLink10.LinkLabel = AnalD8Label
        Me.QueryLink10.LinkSourceCode = "D8"
        Me.QueryLink10.LinkTextBox = Me.AnalD8TextBox
        Me.QueryLink10.Location = New System.Drawing.Point(804, 390)
        Me.QueryLink10.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.QueryLink10.Name = "QueryLink10"
        Me.QueryLink10.Prompt = ""
        Me.QueryLink10.Size = New System.Drawing.Size(25, 22)
        Me.QueryLink10.TabIndex = 29
        Me.QueryLink10.TabStop = False
        '
        'QueryLink11
        '
        Me.QueryLink11.BackColor = System.Drawing.Color.Transparent
        Me.QueryLink11.DescriptionLabel = Nothing
        Me.QueryLink11.LinkLabel = AnalD9Label
        Me.QueryLink11.LinkSourceCode = "D9"
        Me.QueryLink11.LinkTextBox = Me.AnalD9TextBox
        Me.QueryLink11.Location = New System.Drawing.Point(804, 416)
        Me.QueryLink11.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.QueryLink11.Name = "QueryLink11"
        Me.QueryLink11.Prompt = ""
        Me.QueryLink11.Size = New System.Drawing.Size(25, 22)
        Me.QueryLink11.TabIndex = 29
        Me.QueryLink11.TabStop = False
        '
        'readonly1
        '
        Me.readonly1.BackColor = System.Drawing.Color.Transparent
        Me.readonly1.Controls.Add(Me.TitleTextBox)
        Me.readonly1.Location = New System.Drawing.Point(405, 130)
        Me.readonly1.Name = "readonly1"
        Me.readonly1.Size = New System.Drawing.Size(462, 32)
        Me.readonly1.TabIndex = 15
        '
        'readonly2
        '
        Me.readonly2.BackColor = System.Drawing.Color.Transparent
        Me.readonly2.Controls.Add(Me.IdTextBox)
        Me.readonly2.Location = New System.Drawing.Point(248, 22)
        Me.readonly2.Name = "readonly2"
        Me.readonly2.Size = New System.Drawing.Size(115, 38)
        Me.readonly2.TabIndex = 0
        '
        'SoftCopy
        '
        Me.SoftCopy.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.BoldPanel
        Me.SoftCopy.Location = New System.Drawing.Point(28, 93)
        Me.SoftCopy.Name = "SoftCopy"
        Me.SoftCopy.Size = New System.Drawing.Size(251, 30)
        Me.SoftCopy.TabIndex = 33
        Me.SoftCopy.Text = "Soft Copy of Document"
        Me.SoftCopy.Values.ExtraText = ""
        Me.SoftCopy.Values.Image = Nothing
        Me.SoftCopy.Values.Text = "Soft Copy of Document"
        '
        'KryptonBorderEdge1
        '
        Me.KryptonBorderEdge1.Location = New System.Drawing.Point(28, 119)
        Me.KryptonBorderEdge1.Name = "KryptonBorderEdge1"
        Me.KryptonBorderEdge1.Size = New System.Drawing.Size(484, 1)
        Me.KryptonBorderEdge1.StateCommon.Color2 = System.Drawing.Color.White
        Me.KryptonBorderEdge1.StateCommon.ColorAngle = 45.0!
        Me.KryptonBorderEdge1.StateCommon.ColorStyle = ComponentFactory.Krypton.Toolkit.PaletteColorStyle.RadialPath
        Me.KryptonBorderEdge1.TabIndex = 34
        Me.KryptonBorderEdge1.Text = "KryptonBorderEdge1"
        '
        'LinkWithReference
        '
        Me.LinkWithReference.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.BoldPanel
        Me.LinkWithReference.Location = New System.Drawing.Point(32, 207)
        Me.LinkWithReference.Name = "LinkWithReference"
        Me.LinkWithReference.Size = New System.Drawing.Size(136, 30)
        Me.LinkWithReference.TabIndex = 33
        Me.LinkWithReference.Text = "Linked with:"
        Me.LinkWithReference.Values.ExtraText = ""
        Me.LinkWithReference.Values.Image = Nothing
        Me.LinkWithReference.Values.Text = "Linked with:"
        '
        'KryptonBorderEdge2
        '
        Me.KryptonBorderEdge2.Location = New System.Drawing.Point(32, 233)
        Me.KryptonBorderEdge2.Name = "KryptonBorderEdge2"
        Me.KryptonBorderEdge2.Size = New System.Drawing.Size(484, 1)
        Me.KryptonBorderEdge2.StateCommon.Color2 = System.Drawing.Color.White
        Me.KryptonBorderEdge2.StateCommon.ColorAngle = 45.0!
        Me.KryptonBorderEdge2.StateCommon.ColorStyle = ComponentFactory.Krypton.Toolkit.PaletteColorStyle.RadialPath
        Me.KryptonBorderEdge2.TabIndex = 34
        Me.KryptonBorderEdge2.Text = "KryptonBorderEdge1"
        '
        'btnView
        '
        Me.btnView.Location = New System.Drawing.Point(408, 168)
        Me.btnView.Name = "btnView"
        Me.btnView.Size = New System.Drawing.Size(138, 35)
        Me.btnView.TabIndex = 2
        Me.btnView.Text = "View Document"
        Me.btnView.Values.ExtraText = ""
        Me.btnView.Values.Image = Nothing
        Me.btnView.Values.ImageStates.ImageCheckedNormal = Nothing
        Me.btnView.Values.ImageStates.ImageCheckedPressed = Nothing
        Me.btnView.Values.ImageStates.ImageCheckedTracking = Nothing
        Me.btnView.Values.Text = "View Document"
        '
        'DOLUI
        '
        Me.Name = "DOLUI"
        CType(Me.WP, System.ComponentModel.ISupportInitialize).EndInit()
        Me.WP.ResumeLayout(False)
        Me.WP.PerformLayout()
        CType(Me.Part.Panel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Part.Panel.ResumeLayout(False)
        Me.Part.Panel.PerformLayout()
        CType(Me.Part, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Part.ResumeLayout(False)
        CType(Me.DOLBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.readonly1.ResumeLayout(False)
        Me.readonly1.PerformLayout()
        Me.readonly2.ResumeLayout(False)
        Me.readonly2.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents IdTextBox As ComponentFactory.Krypton.Toolkit.KryptonTextBox
    Friend WithEvents DOLBindingSource As System.Windows.Forms.BindingSource
    Friend WithEvents AnalD9TextBox As ComponentFactory.Krypton.Toolkit.KryptonTextBox
    Friend WithEvents AnalD8TextBox As ComponentFactory.Krypton.Toolkit.KryptonTextBox
    Friend WithEvents AnalD7TextBox As ComponentFactory.Krypton.Toolkit.KryptonTextBox
    Friend WithEvents AnalD6TextBox As ComponentFactory.Krypton.Toolkit.KryptonTextBox
    Friend WithEvents AnalD5TextBox As ComponentFactory.Krypton.Toolkit.KryptonTextBox
    Friend WithEvents AnalD4TextBox As ComponentFactory.Krypton.Toolkit.KryptonTextBox
    Friend WithEvents AnalD3TextBox As ComponentFactory.Krypton.Toolkit.KryptonTextBox
    Friend WithEvents AnalD2TextBox As ComponentFactory.Krypton.Toolkit.KryptonTextBox
    Friend WithEvents AnalD1TextBox As ComponentFactory.Krypton.Toolkit.KryptonTextBox
    Friend WithEvents AnalD0TextBox As ComponentFactory.Krypton.Toolkit.KryptonTextBox
    Friend WithEvents TransTypeTextBox As ComponentFactory.Krypton.Toolkit.KryptonTextBox
    Friend WithEvents TitleTextBox As ComponentFactory.Krypton.Toolkit.KryptonTextBox
    Friend WithEvents ReferenceTextBox As ComponentFactory.Krypton.Toolkit.KryptonTextBox
    Friend WithEvents DocIdTextBox As ComponentFactory.Krypton.Toolkit.KryptonTextBox
    Friend WithEvents ErrorProvider1 As System.Windows.Forms.ErrorProvider
    Friend WithEvents QueryLink1 As velvatix.UI.QueryLink
    Friend WithEvents QueryLink2 As velvatix.UI.QueryLink
    Friend WithEvents QueryLink11 As velvatix.UI.QueryLink
    Friend WithEvents QueryLink10 As velvatix.UI.QueryLink
    Friend WithEvents QueryLink9 As velvatix.UI.QueryLink
    Friend WithEvents QueryLink8 As velvatix.UI.QueryLink
    Friend WithEvents QueryLink7 As velvatix.UI.QueryLink
    Friend WithEvents QueryLink6 As velvatix.UI.QueryLink
    Friend WithEvents QueryLink5 As velvatix.UI.QueryLink
    Friend WithEvents QueryLink4 As velvatix.UI.QueryLink
    Friend WithEvents QueryLink3 As velvatix.UI.QueryLink
    Friend WithEvents readonly1 As System.Windows.Forms.Panel
    Friend WithEvents readonly2 As System.Windows.Forms.Panel
    Friend WithEvents SoftCopy As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents KryptonBorderEdge2 As ComponentFactory.Krypton.Toolkit.KryptonBorderEdge
    Friend WithEvents KryptonBorderEdge1 As ComponentFactory.Krypton.Toolkit.KryptonBorderEdge
    Friend WithEvents LinkWithReference As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents btnView As ComponentFactory.Krypton.Toolkit.KryptonButton

End Class
End Namespace
