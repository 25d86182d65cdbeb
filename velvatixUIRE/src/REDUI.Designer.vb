<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class REDUI
    Inherits velvatix.UI.UIGenPart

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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim InvPrefixLabel As ComponentFactory.Krypton.Toolkit.KryptonLabel
        Dim ProformaInterfaceLabel As ComponentFactory.Krypton.Toolkit.KryptonLabel
        Dim SaleInvInterfaceLabel As ComponentFactory.Krypton.Toolkit.KryptonLabel
        Dim ProformaNoTemplateLabel As ComponentFactory.Krypton.Toolkit.KryptonLabel
        Dim KryptonLabel1 As ComponentFactory.Krypton.Toolkit.KryptonLabel
        Dim KryptonLabel2 As ComponentFactory.Krypton.Toolkit.KryptonLabel
        Dim UpdateConvRateLabel As ComponentFactory.Krypton.Toolkit.KryptonLabel
        Dim CjInterfaceLabel As ComponentFactory.Krypton.Toolkit.KryptonLabel
        Dim KryptonLabel3 As ComponentFactory.Krypton.Toolkit.KryptonLabel
        Dim ShowEventsLabel As ComponentFactory.Krypton.Toolkit.KryptonLabel
        Dim ShowFeaturesLabel As ComponentFactory.Krypton.Toolkit.KryptonLabel
        Dim ShowImagesLabel As ComponentFactory.Krypton.Toolkit.KryptonLabel
        Dim ShowRoomsLabel As ComponentFactory.Krypton.Toolkit.KryptonLabel
        Dim ExtDesc0Label As ComponentFactory.Krypton.Toolkit.KryptonLabel
        Dim ExtDate0Label As ComponentFactory.Krypton.Toolkit.KryptonLabel
        Me.ErrorProvider1 = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.REDBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.InvSerialKryptonTextBox = New ComponentFactory.Krypton.Toolkit.KryptonTextBox
        Me.ProformaInterfaceKryptonTextBox = New ComponentFactory.Krypton.Toolkit.KryptonTextBox
        Me.SaleInvInterfaceKryptonTextBox = New ComponentFactory.Krypton.Toolkit.KryptonTextBox
        Me.ProformaSeqKryptonTextBox = New ComponentFactory.Krypton.Toolkit.KryptonTextBox
        Me.QueryLink31 = New velvatix.UI.QueryLink
        Me.QueryLink1 = New velvatix.UI.QueryLink
        Me.LedgerInterface = New ComponentFactory.Krypton.Toolkit.KryptonLabel
        Me.KryptonBorderEdge1 = New ComponentFactory.Krypton.Toolkit.KryptonBorderEdge
        Me.KryptonBorderEdge2 = New ComponentFactory.Krypton.Toolkit.KryptonBorderEdge
        Me.UpdateConvRateKryptonLabel = New ComponentFactory.Krypton.Toolkit.KryptonLabel
        Me.UpdateConvRateKryptonCheckBox = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox
        Me.CjInterfaceKryptonTextBox = New ComponentFactory.Krypton.Toolkit.KryptonTextBox
        Me.QueryLink2 = New velvatix.UI.QueryLink
        Me.ShowEventsKryptonCheckBox = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox
        Me.ShowFeaturesKryptonCheckBox = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox
        Me.ShowImagesKryptonCheckBox = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox
        Me.ShowRoomsKryptonCheckBox = New ComponentFactory.Krypton.Toolkit.KryptonCheckBox
        Me.KryptonBorderEdge3 = New ComponentFactory.Krypton.Toolkit.KryptonBorderEdge
        Me.AdditionalTabsLabel = New ComponentFactory.Krypton.Toolkit.KryptonLabel
        Me.RedExtDesc0KryptonTextBox = New ComponentFactory.Krypton.Toolkit.KryptonTextBox
        Me.RedExtDate0KryptonTextBox = New ComponentFactory.Krypton.Toolkit.KryptonTextBox
        InvPrefixLabel = New ComponentFactory.Krypton.Toolkit.KryptonLabel
        ProformaInterfaceLabel = New ComponentFactory.Krypton.Toolkit.KryptonLabel
        SaleInvInterfaceLabel = New ComponentFactory.Krypton.Toolkit.KryptonLabel
        ProformaNoTemplateLabel = New ComponentFactory.Krypton.Toolkit.KryptonLabel
        KryptonLabel1 = New ComponentFactory.Krypton.Toolkit.KryptonLabel
        KryptonLabel2 = New ComponentFactory.Krypton.Toolkit.KryptonLabel
        UpdateConvRateLabel = New ComponentFactory.Krypton.Toolkit.KryptonLabel
        CjInterfaceLabel = New ComponentFactory.Krypton.Toolkit.KryptonLabel
        KryptonLabel3 = New ComponentFactory.Krypton.Toolkit.KryptonLabel
        ShowEventsLabel = New ComponentFactory.Krypton.Toolkit.KryptonLabel
        ShowFeaturesLabel = New ComponentFactory.Krypton.Toolkit.KryptonLabel
        ShowImagesLabel = New ComponentFactory.Krypton.Toolkit.KryptonLabel
        ShowRoomsLabel = New ComponentFactory.Krypton.Toolkit.KryptonLabel
        ExtDesc0Label = New ComponentFactory.Krypton.Toolkit.KryptonLabel
        ExtDate0Label = New ComponentFactory.Krypton.Toolkit.KryptonLabel
        CType(Me.WP, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.WP.SuspendLayout()
        CType(Me.Part, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Part.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Part.Panel.SuspendLayout()
        Me.Part.SuspendLayout()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.REDBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'WP
        '
        Me.WP.Controls.Add(ExtDate0Label)
        Me.WP.Controls.Add(Me.RedExtDate0KryptonTextBox)
        Me.WP.Controls.Add(ExtDesc0Label)
        Me.WP.Controls.Add(Me.RedExtDesc0KryptonTextBox)
        Me.WP.Controls.Add(ShowRoomsLabel)
        Me.WP.Controls.Add(Me.ShowRoomsKryptonCheckBox)
        Me.WP.Controls.Add(ShowImagesLabel)
        Me.WP.Controls.Add(Me.ShowImagesKryptonCheckBox)
        Me.WP.Controls.Add(ShowFeaturesLabel)
        Me.WP.Controls.Add(Me.ShowFeaturesKryptonCheckBox)
        Me.WP.Controls.Add(ShowEventsLabel)
        Me.WP.Controls.Add(Me.ShowEventsKryptonCheckBox)
        Me.WP.Controls.Add(CjInterfaceLabel)
        Me.WP.Controls.Add(Me.CjInterfaceKryptonTextBox)
        Me.WP.Controls.Add(UpdateConvRateLabel)
        Me.WP.Controls.Add(Me.UpdateConvRateKryptonCheckBox)
        Me.WP.Controls.Add(Me.KryptonBorderEdge3)
        Me.WP.Controls.Add(Me.KryptonBorderEdge2)
        Me.WP.Controls.Add(Me.AdditionalTabsLabel)
        Me.WP.Controls.Add(Me.UpdateConvRateKryptonLabel)
        Me.WP.Controls.Add(Me.KryptonBorderEdge1)
        Me.WP.Controls.Add(Me.LedgerInterface)
        Me.WP.Controls.Add(Me.QueryLink2)
        Me.WP.Controls.Add(Me.QueryLink1)
        Me.WP.Controls.Add(Me.QueryLink31)
        Me.WP.Controls.Add(ProformaNoTemplateLabel)
        Me.WP.Controls.Add(KryptonLabel3)
        Me.WP.Controls.Add(Me.ProformaSeqKryptonTextBox)
        Me.WP.Controls.Add(KryptonLabel2)
        Me.WP.Controls.Add(SaleInvInterfaceLabel)
        Me.WP.Controls.Add(Me.SaleInvInterfaceKryptonTextBox)
        Me.WP.Controls.Add(KryptonLabel1)
        Me.WP.Controls.Add(ProformaInterfaceLabel)
        Me.WP.Controls.Add(Me.ProformaInterfaceKryptonTextBox)
        Me.WP.Controls.Add(InvPrefixLabel)
        Me.WP.Controls.Add(Me.InvSerialKryptonTextBox)
        Me.WP.Size = New System.Drawing.Size(766, 618)
        '
        'ActionBar1
        '
        Me.ActionBar1.Size = New System.Drawing.Size(766, 25)
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(476, 0)
        Me.btnOK.Values.ExtraText = ""
        Me.btnOK.Values.Image = Nothing
        Me.btnOK.Values.ImageStates.ImageCheckedNormal = Nothing
        Me.btnOK.Values.ImageStates.ImageCheckedPressed = Nothing
        Me.btnOK.Values.ImageStates.ImageCheckedTracking = Nothing
        Me.btnOK.Values.Text = "OK"
        '
        'btnOKAndClose
        '
        Me.btnOKAndClose.Location = New System.Drawing.Point(671, 0)
        Me.btnOKAndClose.Values.ExtraText = ""
        Me.btnOKAndClose.Values.Image = Nothing
        Me.btnOKAndClose.Values.ImageStates.ImageCheckedNormal = Nothing
        Me.btnOKAndClose.Values.ImageStates.ImageCheckedPressed = Nothing
        Me.btnOKAndClose.Values.ImageStates.ImageCheckedTracking = Nothing
        Me.btnOKAndClose.Values.Text = "OK and Close"
        '
        'Part
        '
        Me.Part.Size = New System.Drawing.Size(768, 700)
        Me.Part.StateCommon.HeaderPrimary.Border.DrawBorders = CType(((ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Top Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Left) _
                    Or ComponentFactory.Krypton.Toolkit.PaletteDrawBorders.Right), ComponentFactory.Krypton.Toolkit.PaletteDrawBorders)
        Me.Part.ValuesPrimary.Description = ""
        Me.Part.ValuesPrimary.Heading = "Heading"
        Me.Part.ValuesPrimary.Image = Nothing
        Me.Part.ValuesPrimary.ImageTransparentColor = System.Drawing.Color.White
        Me.Part.ValuesSecondary.Description = ""
        Me.Part.ValuesSecondary.Heading = "Description"
        Me.Part.ValuesSecondary.Image = Nothing
        '
        'InvPrefixLabel
        '
        InvPrefixLabel.Location = New System.Drawing.Point(35, 59)
        InvPrefixLabel.Name = "InvPrefixLabel"
        InvPrefixLabel.Size = New System.Drawing.Size(58, 19)
        InvPrefixLabel.TabIndex = 13
        InvPrefixLabel.Text = "Inv Prefix:"
        InvPrefixLabel.Values.ExtraText = ""
        InvPrefixLabel.Values.Image = Nothing
        InvPrefixLabel.Values.Text = "Inv Prefix:"
        '
        'ProformaInterfaceLabel
        '
        ProformaInterfaceLabel.Location = New System.Drawing.Point(39, 177)
        ProformaInterfaceLabel.Name = "ProformaInterfaceLabel"
        ProformaInterfaceLabel.Size = New System.Drawing.Size(106, 19)
        ProformaInterfaceLabel.TabIndex = 14
        ProformaInterfaceLabel.Text = "Proforma Interface:"
        ProformaInterfaceLabel.Values.ExtraText = ""
        ProformaInterfaceLabel.Values.Image = Nothing
        ProformaInterfaceLabel.Values.Text = "Proforma Interface:"
        '
        'SaleInvInterfaceLabel
        '
        SaleInvInterfaceLabel.Location = New System.Drawing.Point(39, 208)
        SaleInvInterfaceLabel.Name = "SaleInvInterfaceLabel"
        SaleInvInterfaceLabel.Size = New System.Drawing.Size(98, 19)
        SaleInvInterfaceLabel.TabIndex = 15
        SaleInvInterfaceLabel.Text = "Sale Inv Interface:"
        SaleInvInterfaceLabel.Values.ExtraText = ""
        SaleInvInterfaceLabel.Values.Image = Nothing
        SaleInvInterfaceLabel.Values.Text = "Sale Inv Interface:"
        '
        'ProformaNoTemplateLabel
        '
        ProformaNoTemplateLabel.Location = New System.Drawing.Point(35, 30)
        ProformaNoTemplateLabel.Name = "ProformaNoTemplateLabel"
        ProformaNoTemplateLabel.Size = New System.Drawing.Size(227, 19)
        ProformaNoTemplateLabel.TabIndex = 16
        ProformaNoTemplateLabel.Text = "Proforma No Template:"
        ProformaNoTemplateLabel.Values.ExtraText = "(ex: PROF-{0:0000})"
        ProformaNoTemplateLabel.Values.Image = Nothing
        ProformaNoTemplateLabel.Values.Text = "Proforma No Template:"
        '
        'KryptonLabel1
        '
        KryptonLabel1.Location = New System.Drawing.Point(516, 176)
        KryptonLabel1.Name = "KryptonLabel1"
        KryptonLabel1.Size = New System.Drawing.Size(18, 19)
        KryptonLabel1.TabIndex = 14
        KryptonLabel1.Text = "..."
        KryptonLabel1.Values.ExtraText = ""
        KryptonLabel1.Values.Image = Nothing
        KryptonLabel1.Values.Text = "..."
        '
        'KryptonLabel2
        '
        KryptonLabel2.Location = New System.Drawing.Point(516, 207)
        KryptonLabel2.Name = "KryptonLabel2"
        KryptonLabel2.Size = New System.Drawing.Size(18, 19)
        KryptonLabel2.TabIndex = 15
        KryptonLabel2.Text = "..."
        KryptonLabel2.Values.ExtraText = ""
        KryptonLabel2.Values.Image = Nothing
        KryptonLabel2.Values.Text = "..."
        '
        'UpdateConvRateLabel
        '
        UpdateConvRateLabel.Location = New System.Drawing.Point(36, 333)
        UpdateConvRateLabel.Name = "UpdateConvRateLabel"
        UpdateConvRateLabel.Size = New System.Drawing.Size(103, 19)
        UpdateConvRateLabel.TabIndex = 39
        UpdateConvRateLabel.Text = "Update Conv Rate:"
        UpdateConvRateLabel.Values.ExtraText = ""
        UpdateConvRateLabel.Values.Image = Nothing
        UpdateConvRateLabel.Values.Text = "Update Conv Rate:"
        '
        'CjInterfaceLabel
        '
        CjInterfaceLabel.Location = New System.Drawing.Point(39, 234)
        CjInterfaceLabel.Name = "CjInterfaceLabel"
        CjInterfaceLabel.Size = New System.Drawing.Size(69, 19)
        CjInterfaceLabel.TabIndex = 40
        CjInterfaceLabel.Text = "Cj Interface:"
        CjInterfaceLabel.Values.ExtraText = ""
        CjInterfaceLabel.Values.Image = Nothing
        CjInterfaceLabel.Values.Text = "Cj Interface:"
        '
        'KryptonLabel3
        '
        KryptonLabel3.Location = New System.Drawing.Point(516, 238)
        KryptonLabel3.Name = "KryptonLabel3"
        KryptonLabel3.Size = New System.Drawing.Size(18, 19)
        KryptonLabel3.TabIndex = 15
        KryptonLabel3.Text = "..."
        KryptonLabel3.Values.ExtraText = ""
        KryptonLabel3.Values.Image = Nothing
        KryptonLabel3.Values.Text = "..."
        '
        'ShowEventsLabel
        '
        ShowEventsLabel.Location = New System.Drawing.Point(36, 434)
        ShowEventsLabel.Name = "ShowEventsLabel"
        ShowEventsLabel.Size = New System.Drawing.Size(75, 19)
        ShowEventsLabel.TabIndex = 40
        ShowEventsLabel.Text = "Show Events:"
        ShowEventsLabel.Values.ExtraText = ""
        ShowEventsLabel.Values.Image = Nothing
        ShowEventsLabel.Values.Text = "Show Events:"
        '
        'ShowFeaturesLabel
        '
        ShowFeaturesLabel.Location = New System.Drawing.Point(36, 460)
        ShowFeaturesLabel.Name = "ShowFeaturesLabel"
        ShowFeaturesLabel.Size = New System.Drawing.Size(85, 19)
        ShowFeaturesLabel.TabIndex = 41
        ShowFeaturesLabel.Text = "Show Features:"
        ShowFeaturesLabel.Values.ExtraText = ""
        ShowFeaturesLabel.Values.Image = Nothing
        ShowFeaturesLabel.Values.Text = "Show Features:"
        '
        'ShowImagesLabel
        '
        ShowImagesLabel.Location = New System.Drawing.Point(36, 486)
        ShowImagesLabel.Name = "ShowImagesLabel"
        ShowImagesLabel.Size = New System.Drawing.Size(79, 19)
        ShowImagesLabel.TabIndex = 42
        ShowImagesLabel.Text = "Show Images:"
        ShowImagesLabel.Values.ExtraText = ""
        ShowImagesLabel.Values.Image = Nothing
        ShowImagesLabel.Values.Text = "Show Images:"
        '
        'ShowRoomsLabel
        '
        ShowRoomsLabel.Location = New System.Drawing.Point(36, 512)
        ShowRoomsLabel.Name = "ShowRoomsLabel"
        ShowRoomsLabel.Size = New System.Drawing.Size(78, 19)
        ShowRoomsLabel.TabIndex = 43
        ShowRoomsLabel.Text = "Show Rooms:"
        ShowRoomsLabel.Values.ExtraText = ""
        ShowRoomsLabel.Values.Image = Nothing
        ShowRoomsLabel.Values.Text = "Show Rooms:"
        '
        'ExtDesc0Label
        '
        ExtDesc0Label.Location = New System.Drawing.Point(35, 84)
        ExtDesc0Label.Name = "ExtDesc0Label"
        ExtDesc0Label.Size = New System.Drawing.Size(61, 19)
        ExtDesc0Label.TabIndex = 44
        ExtDesc0Label.Text = "Ext Desc0:"
        ExtDesc0Label.Values.ExtraText = ""
        ExtDesc0Label.Values.Image = Nothing
        ExtDesc0Label.Values.Text = "Ext Desc0:"
        '
        'ExtDate0Label
        '
        ExtDate0Label.Location = New System.Drawing.Point(35, 112)
        ExtDate0Label.Name = "ExtDate0Label"
        ExtDate0Label.Size = New System.Drawing.Size(60, 19)
        ExtDate0Label.TabIndex = 45
        ExtDate0Label.Text = "Ext Date0:"
        ExtDate0Label.Values.ExtraText = ""
        ExtDate0Label.Values.Image = Nothing
        ExtDate0Label.Values.Text = "Ext Date0:"
        '
        'ErrorProvider1
        '
        Me.ErrorProvider1.ContainerControl = Me
        Me.ErrorProvider1.DataSource = Me.REDBindingSource
        '
        'REDBindingSource
        '
        Me.REDBindingSource.DataSource = GetType(velvatix.BO.RE.RED)
        '
        'InvSerialKryptonTextBox
        '
        Me.InvSerialKryptonTextBox.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.REDBindingSource, "InvPrefix", True))
        Me.InvSerialKryptonTextBox.Location = New System.Drawing.Point(385, 56)
        Me.InvSerialKryptonTextBox.MaxLength = 10
        Me.InvSerialKryptonTextBox.Name = "InvSerialKryptonTextBox"
        Me.InvSerialKryptonTextBox.Size = New System.Drawing.Size(100, 22)
        Me.InvSerialKryptonTextBox.TabIndex = 1
        '
        'ProformaInterfaceKryptonTextBox
        '
        Me.ProformaInterfaceKryptonTextBox.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.REDBindingSource, "ProformaInterface", True))
        Me.ProformaInterfaceKryptonTextBox.Location = New System.Drawing.Point(385, 174)
        Me.ProformaInterfaceKryptonTextBox.MaxLength = 5
        Me.ProformaInterfaceKryptonTextBox.Name = "ProformaInterfaceKryptonTextBox"
        Me.ProformaInterfaceKryptonTextBox.Size = New System.Drawing.Size(100, 22)
        Me.ProformaInterfaceKryptonTextBox.TabIndex = 4
        '
        'SaleInvInterfaceKryptonTextBox
        '
        Me.SaleInvInterfaceKryptonTextBox.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.REDBindingSource, "SaleInvInterface", True))
        Me.SaleInvInterfaceKryptonTextBox.Location = New System.Drawing.Point(385, 205)
        Me.SaleInvInterfaceKryptonTextBox.MaxLength = 5
        Me.SaleInvInterfaceKryptonTextBox.Name = "SaleInvInterfaceKryptonTextBox"
        Me.SaleInvInterfaceKryptonTextBox.Size = New System.Drawing.Size(100, 22)
        Me.SaleInvInterfaceKryptonTextBox.TabIndex = 5
        '
        'ProformaSeqKryptonTextBox
        '
        Me.ProformaSeqKryptonTextBox.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.REDBindingSource, "ProformaSeq", True))
        Me.ProformaSeqKryptonTextBox.Location = New System.Drawing.Point(385, 27)
        Me.ProformaSeqKryptonTextBox.MaxLength = 19
        Me.ProformaSeqKryptonTextBox.Name = "ProformaSeqKryptonTextBox"
        Me.ProformaSeqKryptonTextBox.Size = New System.Drawing.Size(204, 22)
        Me.ProformaSeqKryptonTextBox.TabIndex = 0
        '
        'QueryLink31
        '
        Me.QueryLink31.BackColor = System.Drawing.Color.Transparent
        Me.QueryLink31.DescriptionLabel = KryptonLabel1
        Me.QueryLink31.DescriptionTextBox = Nothing
        Me.QueryLink31.LinkLabel = Nothing
        Me.QueryLink31.LinkSourceCode = "LI"
        Me.QueryLink31.LinkTextBox = Me.ProformaInterfaceKryptonTextBox
        Me.QueryLink31.Location = New System.Drawing.Point(486, 174)
        Me.QueryLink31.Margin = New System.Windows.Forms.Padding(4)
        Me.QueryLink31.Name = "QueryLink31"
        Me.QueryLink31.Prompt = ""
        Me.QueryLink31.Size = New System.Drawing.Size(23, 23)
        Me.QueryLink31.TabIndex = 35
        '
        'QueryLink1
        '
        Me.QueryLink1.BackColor = System.Drawing.Color.Transparent
        Me.QueryLink1.DescriptionLabel = KryptonLabel2
        Me.QueryLink1.DescriptionTextBox = Nothing
        Me.QueryLink1.LinkLabel = Nothing
        Me.QueryLink1.LinkSourceCode = "LI"
        Me.QueryLink1.LinkTextBox = Me.SaleInvInterfaceKryptonTextBox
        Me.QueryLink1.Location = New System.Drawing.Point(486, 205)
        Me.QueryLink1.Margin = New System.Windows.Forms.Padding(4)
        Me.QueryLink1.Name = "QueryLink1"
        Me.QueryLink1.Prompt = ""
        Me.QueryLink1.Size = New System.Drawing.Size(23, 23)
        Me.QueryLink1.TabIndex = 35
        '
        'LedgerInterface
        '
        Me.LedgerInterface.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.TitleControl
        Me.LedgerInterface.Location = New System.Drawing.Point(36, 127)
        Me.LedgerInterface.Name = "LedgerInterface"
        Me.LedgerInterface.Size = New System.Drawing.Size(147, 27)
        Me.LedgerInterface.TabIndex = 36
        Me.LedgerInterface.Text = "Ledger Interface"
        Me.LedgerInterface.Values.ExtraText = ""
        Me.LedgerInterface.Values.Image = Nothing
        Me.LedgerInterface.Values.Text = "Ledger Interface"
        '
        'KryptonBorderEdge1
        '
        Me.KryptonBorderEdge1.Location = New System.Drawing.Point(35, 165)
        Me.KryptonBorderEdge1.Name = "KryptonBorderEdge1"
        Me.KryptonBorderEdge1.Size = New System.Drawing.Size(730, 1)
        Me.KryptonBorderEdge1.StateCommon.Color2 = System.Drawing.Color.Transparent
        Me.KryptonBorderEdge1.StateCommon.ColorAngle = 45.0!
        Me.KryptonBorderEdge1.StateCommon.ColorStyle = CType(12, ComponentFactory.Krypton.Toolkit.PaletteColorStyle)
        Me.KryptonBorderEdge1.TabIndex = 37
        Me.KryptonBorderEdge1.Text = "KryptonBorderEdge1"
        '
        'KryptonBorderEdge2
        '
        Me.KryptonBorderEdge2.Location = New System.Drawing.Point(33, 326)
        Me.KryptonBorderEdge2.Name = "KryptonBorderEdge2"
        Me.KryptonBorderEdge2.Size = New System.Drawing.Size(730, 1)
        Me.KryptonBorderEdge2.StateCommon.Color2 = System.Drawing.Color.Transparent
        Me.KryptonBorderEdge2.StateCommon.ColorAngle = 45.0!
        Me.KryptonBorderEdge2.StateCommon.ColorStyle = CType(12, ComponentFactory.Krypton.Toolkit.PaletteColorStyle)
        Me.KryptonBorderEdge2.TabIndex = 39
        Me.KryptonBorderEdge2.Text = "KryptonBorderEdge2"
        '
        'UpdateConvRateKryptonLabel
        '
        Me.UpdateConvRateKryptonLabel.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.TitleControl
        Me.UpdateConvRateKryptonLabel.Location = New System.Drawing.Point(34, 288)
        Me.UpdateConvRateKryptonLabel.Name = "UpdateConvRateKryptonLabel"
        Me.UpdateConvRateKryptonLabel.Size = New System.Drawing.Size(211, 27)
        Me.UpdateConvRateKryptonLabel.TabIndex = 38
        Me.UpdateConvRateKryptonLabel.Text = "Update Conversion Rate"
        Me.UpdateConvRateKryptonLabel.Values.ExtraText = ""
        Me.UpdateConvRateKryptonLabel.Values.Image = Nothing
        Me.UpdateConvRateKryptonLabel.Values.Text = "Update Conversion Rate"
        '
        'UpdateConvRateKryptonCheckBox
        '
        Me.UpdateConvRateKryptonCheckBox.DataBindings.Add(New System.Windows.Forms.Binding("CheckState", Me.REDBindingSource, "UpdateConvRate", True))
        Me.UpdateConvRateKryptonCheckBox.Location = New System.Drawing.Point(382, 333)
        Me.UpdateConvRateKryptonCheckBox.Name = "UpdateConvRateKryptonCheckBox"
        Me.UpdateConvRateKryptonCheckBox.Size = New System.Drawing.Size(28, 19)
        Me.UpdateConvRateKryptonCheckBox.TabIndex = 7
        Me.UpdateConvRateKryptonCheckBox.Text = "_"
        Me.UpdateConvRateKryptonCheckBox.Values.ExtraText = ""
        Me.UpdateConvRateKryptonCheckBox.Values.Image = Nothing
        Me.UpdateConvRateKryptonCheckBox.Values.Text = "_"
        '
        'CjInterfaceKryptonTextBox
        '
        Me.CjInterfaceKryptonTextBox.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.REDBindingSource, "CjInterface", True))
        Me.CjInterfaceKryptonTextBox.Location = New System.Drawing.Point(385, 234)
        Me.CjInterfaceKryptonTextBox.Name = "CjInterfaceKryptonTextBox"
        Me.CjInterfaceKryptonTextBox.Size = New System.Drawing.Size(100, 22)
        Me.CjInterfaceKryptonTextBox.TabIndex = 6
        '
        'QueryLink2
        '
        Me.QueryLink2.BackColor = System.Drawing.Color.Transparent
        Me.QueryLink2.DescriptionLabel = KryptonLabel3
        Me.QueryLink2.DescriptionTextBox = Nothing
        Me.QueryLink2.LinkLabel = Nothing
        Me.QueryLink2.LinkSourceCode = "LI"
        Me.QueryLink2.LinkTextBox = Me.CjInterfaceKryptonTextBox
        Me.QueryLink2.Location = New System.Drawing.Point(486, 236)
        Me.QueryLink2.Margin = New System.Windows.Forms.Padding(4)
        Me.QueryLink2.Name = "QueryLink2"
        Me.QueryLink2.Prompt = ""
        Me.QueryLink2.Size = New System.Drawing.Size(23, 23)
        Me.QueryLink2.TabIndex = 35
        '
        'ShowEventsKryptonCheckBox
        '
        Me.ShowEventsKryptonCheckBox.DataBindings.Add(New System.Windows.Forms.Binding("CheckState", Me.REDBindingSource, "ShowEvents", True))
        Me.ShowEventsKryptonCheckBox.Location = New System.Drawing.Point(380, 434)
        Me.ShowEventsKryptonCheckBox.Name = "ShowEventsKryptonCheckBox"
        Me.ShowEventsKryptonCheckBox.Size = New System.Drawing.Size(28, 19)
        Me.ShowEventsKryptonCheckBox.TabIndex = 41
        Me.ShowEventsKryptonCheckBox.Text = "_"
        Me.ShowEventsKryptonCheckBox.Values.ExtraText = ""
        Me.ShowEventsKryptonCheckBox.Values.Image = Nothing
        Me.ShowEventsKryptonCheckBox.Values.Text = "_"
        '
        'ShowFeaturesKryptonCheckBox
        '
        Me.ShowFeaturesKryptonCheckBox.DataBindings.Add(New System.Windows.Forms.Binding("CheckState", Me.REDBindingSource, "ShowFeatures", True))
        Me.ShowFeaturesKryptonCheckBox.Location = New System.Drawing.Point(380, 460)
        Me.ShowFeaturesKryptonCheckBox.Name = "ShowFeaturesKryptonCheckBox"
        Me.ShowFeaturesKryptonCheckBox.Size = New System.Drawing.Size(28, 19)
        Me.ShowFeaturesKryptonCheckBox.TabIndex = 42
        Me.ShowFeaturesKryptonCheckBox.Text = "_"
        Me.ShowFeaturesKryptonCheckBox.Values.ExtraText = ""
        Me.ShowFeaturesKryptonCheckBox.Values.Image = Nothing
        Me.ShowFeaturesKryptonCheckBox.Values.Text = "_"
        '
        'ShowImagesKryptonCheckBox
        '
        Me.ShowImagesKryptonCheckBox.DataBindings.Add(New System.Windows.Forms.Binding("CheckState", Me.REDBindingSource, "ShowImages", True))
        Me.ShowImagesKryptonCheckBox.Location = New System.Drawing.Point(380, 486)
        Me.ShowImagesKryptonCheckBox.Name = "ShowImagesKryptonCheckBox"
        Me.ShowImagesKryptonCheckBox.Size = New System.Drawing.Size(28, 19)
        Me.ShowImagesKryptonCheckBox.TabIndex = 43
        Me.ShowImagesKryptonCheckBox.Text = "_"
        Me.ShowImagesKryptonCheckBox.Values.ExtraText = ""
        Me.ShowImagesKryptonCheckBox.Values.Image = Nothing
        Me.ShowImagesKryptonCheckBox.Values.Text = "_"
        '
        'ShowRoomsKryptonCheckBox
        '
        Me.ShowRoomsKryptonCheckBox.DataBindings.Add(New System.Windows.Forms.Binding("CheckState", Me.REDBindingSource, "ShowRooms", True))
        Me.ShowRoomsKryptonCheckBox.Location = New System.Drawing.Point(380, 512)
        Me.ShowRoomsKryptonCheckBox.Name = "ShowRoomsKryptonCheckBox"
        Me.ShowRoomsKryptonCheckBox.Size = New System.Drawing.Size(28, 19)
        Me.ShowRoomsKryptonCheckBox.TabIndex = 44
        Me.ShowRoomsKryptonCheckBox.Text = "_"
        Me.ShowRoomsKryptonCheckBox.Values.ExtraText = ""
        Me.ShowRoomsKryptonCheckBox.Values.Image = Nothing
        Me.ShowRoomsKryptonCheckBox.Values.Text = "_"
        '
        'KryptonBorderEdge3
        '
        Me.KryptonBorderEdge3.Location = New System.Drawing.Point(33, 427)
        Me.KryptonBorderEdge3.Name = "KryptonBorderEdge3"
        Me.KryptonBorderEdge3.Size = New System.Drawing.Size(730, 1)
        Me.KryptonBorderEdge3.StateCommon.Color2 = System.Drawing.Color.Transparent
        Me.KryptonBorderEdge3.StateCommon.ColorAngle = 45.0!
        Me.KryptonBorderEdge3.StateCommon.ColorStyle = CType(12, ComponentFactory.Krypton.Toolkit.PaletteColorStyle)
        Me.KryptonBorderEdge3.TabIndex = 39
        Me.KryptonBorderEdge3.Text = "KryptonBorderEdge2"
        '
        'AdditionalTabsLabel
        '
        Me.AdditionalTabsLabel.LabelStyle = ComponentFactory.Krypton.Toolkit.LabelStyle.TitleControl
        Me.AdditionalTabsLabel.Location = New System.Drawing.Point(33, 391)
        Me.AdditionalTabsLabel.Name = "AdditionalTabsLabel"
        Me.AdditionalTabsLabel.Size = New System.Drawing.Size(142, 27)
        Me.AdditionalTabsLabel.TabIndex = 38
        Me.AdditionalTabsLabel.Text = "Additional Tabs"
        Me.AdditionalTabsLabel.Values.ExtraText = ""
        Me.AdditionalTabsLabel.Values.Image = Nothing
        Me.AdditionalTabsLabel.Values.Text = "Additional Tabs"
        '
        'RedExtDesc0KryptonTextBox
        '
        Me.RedExtDesc0KryptonTextBox.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.REDBindingSource, "RedExtDesc0", True))
        Me.RedExtDesc0KryptonTextBox.Location = New System.Drawing.Point(289, 84)
        Me.RedExtDesc0KryptonTextBox.Name = "RedExtDesc0KryptonTextBox"
        Me.RedExtDesc0KryptonTextBox.Size = New System.Drawing.Size(459, 22)
        Me.RedExtDesc0KryptonTextBox.TabIndex = 2
        '
        'RedExtDate0KryptonTextBox
        '
        Me.RedExtDate0KryptonTextBox.DataBindings.Add(New System.Windows.Forms.Binding("Text", Me.REDBindingSource, "RedExtDate0", True))
        Me.RedExtDate0KryptonTextBox.Location = New System.Drawing.Point(289, 112)
        Me.RedExtDate0KryptonTextBox.Name = "RedExtDate0KryptonTextBox"
        Me.RedExtDate0KryptonTextBox.Size = New System.Drawing.Size(459, 22)
        Me.RedExtDate0KryptonTextBox.TabIndex = 3
        '
        'REDUI
        '
        Me.Name = "REDUI"
        Me.Size = New System.Drawing.Size(768, 700)
        CType(Me.WP, System.ComponentModel.ISupportInitialize).EndInit()
        Me.WP.ResumeLayout(False)
        Me.WP.PerformLayout()
        CType(Me.Part.Panel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Part.Panel.ResumeLayout(False)
        Me.Part.Panel.PerformLayout()
        CType(Me.Part, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Part.ResumeLayout(False)
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.REDBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ErrorProvider1 As System.Windows.Forms.ErrorProvider
    Friend WithEvents ProformaSeqKryptonTextBox As ComponentFactory.Krypton.Toolkit.KryptonTextBox
    Friend WithEvents REDBindingSource As System.Windows.Forms.BindingSource
    Friend WithEvents SaleInvInterfaceKryptonTextBox As ComponentFactory.Krypton.Toolkit.KryptonTextBox
    Friend WithEvents ProformaInterfaceKryptonTextBox As ComponentFactory.Krypton.Toolkit.KryptonTextBox
    Friend WithEvents InvSerialKryptonTextBox As ComponentFactory.Krypton.Toolkit.KryptonTextBox
    Friend WithEvents QueryLink1 As velvatix.UI.QueryLink
    Friend WithEvents QueryLink31 As velvatix.UI.QueryLink
    Friend WithEvents KryptonBorderEdge1 As ComponentFactory.Krypton.Toolkit.KryptonBorderEdge
    Friend WithEvents LedgerInterface As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents KryptonBorderEdge2 As ComponentFactory.Krypton.Toolkit.KryptonBorderEdge
    Friend WithEvents UpdateConvRateKryptonLabel As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents UpdateConvRateKryptonCheckBox As ComponentFactory.Krypton.Toolkit.KryptonCheckBox
    Friend WithEvents CjInterfaceKryptonTextBox As ComponentFactory.Krypton.Toolkit.KryptonTextBox
    Friend WithEvents QueryLink2 As velvatix.UI.QueryLink
    Friend WithEvents ShowRoomsKryptonCheckBox As ComponentFactory.Krypton.Toolkit.KryptonCheckBox
    Friend WithEvents ShowImagesKryptonCheckBox As ComponentFactory.Krypton.Toolkit.KryptonCheckBox
    Friend WithEvents ShowFeaturesKryptonCheckBox As ComponentFactory.Krypton.Toolkit.KryptonCheckBox
    Friend WithEvents ShowEventsKryptonCheckBox As ComponentFactory.Krypton.Toolkit.KryptonCheckBox
    Friend WithEvents KryptonBorderEdge3 As ComponentFactory.Krypton.Toolkit.KryptonBorderEdge
    Friend WithEvents AdditionalTabsLabel As ComponentFactory.Krypton.Toolkit.KryptonLabel
    Friend WithEvents RedExtDate0KryptonTextBox As ComponentFactory.Krypton.Toolkit.KryptonTextBox
    Friend WithEvents RedExtDesc0KryptonTextBox As ComponentFactory.Krypton.Toolkit.KryptonTextBox
End Class
