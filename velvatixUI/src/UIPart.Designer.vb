<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UIPart
    Inherits System.Windows.Forms.UserControl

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(UIPart))
        Me.Part = New ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup()
        Me.btnFirst = New ComponentFactory.Krypton.Toolkit.ButtonSpecHeaderGroup()
        Me.btnPrevious = New ComponentFactory.Krypton.Toolkit.ButtonSpecHeaderGroup()
        Me.btnNavPosition = New ComponentFactory.Krypton.Toolkit.ButtonSpecHeaderGroup()
        Me.btnQuery = New ComponentFactory.Krypton.Toolkit.ButtonSpecHeaderGroup()
        Me.btnNext = New ComponentFactory.Krypton.Toolkit.ButtonSpecHeaderGroup()
        Me.btnLast = New ComponentFactory.Krypton.Toolkit.ButtonSpecHeaderGroup()
        Me.filler = New ComponentFactory.Krypton.Toolkit.ButtonSpecHeaderGroup()
        Me.btnChoosePart = New ComponentFactory.Krypton.Toolkit.ButtonSpecHeaderGroup()
        Me.btnClose = New ComponentFactory.Krypton.Toolkit.ButtonSpecHeaderGroup()
        CType(Me.Part, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Part.Panel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Part.SuspendLayout()
        Me.SuspendLayout()
        '
        'Part
        '
        Me.Part.AutoCollapseArrow = False
        Me.Part.AutoSize = True
        Me.Part.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowOnly
        Me.Part.ButtonSpecs.AddRange(New ComponentFactory.Krypton.Toolkit.ButtonSpecHeaderGroup() {Me.btnFirst, Me.btnPrevious, Me.btnNavPosition, Me.btnQuery, Me.btnNext, Me.btnLast, Me.filler, Me.btnChoosePart, Me.btnClose})
        Me.Part.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Part.HeaderVisibleSecondary = False
        Me.Part.Location = New System.Drawing.Point(0, 0)
        Me.Part.Name = "Part"
        '
        'Part.Panel
        '
        Me.Part.Panel.AutoScroll = True
        Me.Part.Size = New System.Drawing.Size(979, 679)
        Me.Part.TabIndex = 0
        Me.Part.Text = "Heading"
        Me.Part.ValuesPrimary.Description = ""
        Me.Part.ValuesPrimary.Heading = "Heading"
        Me.Part.ValuesPrimary.Image = CType(resources.GetObject("Part.ValuesPrimary.Image"), System.Drawing.Image)
        Me.Part.ValuesPrimary.ImageTransparentColor = System.Drawing.Color.White
        Me.Part.ValuesSecondary.Description = ""
        Me.Part.ValuesSecondary.Heading = "Description"
        Me.Part.ValuesSecondary.Image = Nothing
        '
        'btnFirst
        '
        Me.btnFirst.Edge = ComponentFactory.Krypton.Toolkit.PaletteRelativeEdgeAlign.Far
        Me.btnFirst.ExtraText = ""
        Me.btnFirst.Image = Nothing
        Me.btnFirst.Text = ""
        Me.btnFirst.Type = ComponentFactory.Krypton.Toolkit.PaletteButtonSpecStyle.ArrowLeft
        Me.btnFirst.UniqueName = "btnFirst"
        '
        'btnPrevious
        '
        Me.btnPrevious.ExtraText = ""
        Me.btnPrevious.Image = Nothing
        Me.btnPrevious.Text = ""
        Me.btnPrevious.Type = ComponentFactory.Krypton.Toolkit.PaletteButtonSpecStyle.Previous
        Me.btnPrevious.UniqueName = "btnPrevious"
        '
        'btnNavPosition
        '
        Me.btnNavPosition.ExtraText = "-/-"
        Me.btnNavPosition.Image = Nothing
        Me.btnNavPosition.Style = ComponentFactory.Krypton.Toolkit.PaletteButtonStyle.Cluster
        Me.btnNavPosition.Text = "Record:"
        Me.btnNavPosition.UniqueName = "btnNavPosition"
        '
        'btnQuery
        '
        Me.btnQuery.ExtraText = ""
        Me.btnQuery.Image = Nothing
        Me.btnQuery.Text = ""
        Me.btnQuery.Type = ComponentFactory.Krypton.Toolkit.PaletteButtonSpecStyle.Context
        Me.btnQuery.UniqueName = "btnQuery"
        '
        'btnNext
        '
        Me.btnNext.ExtraText = ""
        Me.btnNext.Image = Nothing
        Me.btnNext.Text = ""
        Me.btnNext.Type = ComponentFactory.Krypton.Toolkit.PaletteButtonSpecStyle.Next
        Me.btnNext.UniqueName = "btnNext"
        '
        'btnLast
        '
        Me.btnLast.ExtraText = ""
        Me.btnLast.Image = Nothing
        Me.btnLast.Text = ""
        Me.btnLast.Type = ComponentFactory.Krypton.Toolkit.PaletteButtonSpecStyle.ArrowRight
        Me.btnLast.UniqueName = "btnLast"
        '
        'filler
        '
        Me.filler.ExtraText = ""
        Me.filler.Image = Nothing
        Me.filler.Text = "        "
        Me.filler.UniqueName = "38CBA46B3CDE4B2A38CBA46B3CDE4B2A"
        '
        'btnChoosePart
        '
        Me.btnChoosePart.ExtraText = ""
        Me.btnChoosePart.Image = Nothing
        Me.btnChoosePart.Text = ""
        Me.btnChoosePart.Type = ComponentFactory.Krypton.Toolkit.PaletteButtonSpecStyle.FormMin
        Me.btnChoosePart.UniqueName = "btnChoosePart"
        '
        'btnClose
        '
        Me.btnClose.ExtraText = ""
        Me.btnClose.Image = Nothing
        Me.btnClose.Text = ""
        Me.btnClose.Type = ComponentFactory.Krypton.Toolkit.PaletteButtonSpecStyle.Close
        Me.btnClose.UniqueName = "btnExit"
        '
        'UIPart
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.AutoScroll = True
        Me.AutoSize = True
        Me.Controls.Add(Me.Part)
        Me.DoubleBuffered = True
        Me.Name = "UIPart"
        Me.Size = New System.Drawing.Size(979, 679)
        CType(Me.Part.Panel, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Part, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Part.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Public WithEvents Part As ComponentFactory.Krypton.Toolkit.KryptonHeaderGroup
    Public WithEvents btnClose As ComponentFactory.Krypton.Toolkit.ButtonSpecHeaderGroup
    Public WithEvents btnFirst As ComponentFactory.Krypton.Toolkit.ButtonSpecHeaderGroup
    Public WithEvents btnPrevious As ComponentFactory.Krypton.Toolkit.ButtonSpecHeaderGroup
    Public WithEvents btnNext As ComponentFactory.Krypton.Toolkit.ButtonSpecHeaderGroup
    Public WithEvents btnLast As ComponentFactory.Krypton.Toolkit.ButtonSpecHeaderGroup
    Friend WithEvents filler As ComponentFactory.Krypton.Toolkit.ButtonSpecHeaderGroup
    Friend WithEvents btnChoosePart As ComponentFactory.Krypton.Toolkit.ButtonSpecHeaderGroup
    Public WithEvents btnQuery As ComponentFactory.Krypton.Toolkit.ButtonSpecHeaderGroup
    Public WithEvents btnNavPosition As ComponentFactory.Krypton.Toolkit.ButtonSpecHeaderGroup
End Class
