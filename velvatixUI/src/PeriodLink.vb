''' <summary>
''' Link button placed beside PeriodTextBox, the sibling of CalendarLink for ledger periods. A click
''' or F5 in the box replaces the box text with the period ("yyyy/ppp") picked in PeriodSelector.
''' </summary>
Public Class PeriodLink
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Private WithEvents _periodTextBox As ComponentFactory.Krypton.Toolkit.KryptonTextBox = Nothing
    Private _label As ComponentFactory.Krypton.Toolkit.KryptonLabel = Nothing

    ''' <summary>
    ''' Select the text box this period link attached to
    ''' </summary>
    <System.ComponentModel.Category("Period Link Setup")> _
    <System.ComponentModel.Description("Select the text box this period link attached to")> _
    Public Property PeriodTextBox() As ComponentFactory.Krypton.Toolkit.KryptonTextBox
        Get
            Return _periodTextBox
        End Get
        Set(ByVal value As ComponentFactory.Krypton.Toolkit.KryptonTextBox)
            _periodTextBox = value
        End Set
    End Property

    <System.ComponentModel.Category("Period Link Setup")> _
    <System.ComponentModel.Description("Krypton Label")> _
    Public Property LinkLabel() As ComponentFactory.Krypton.Toolkit.KryptonLabel
        Get
            Return _label
        End Get
        Set(ByVal value As ComponentFactory.Krypton.Toolkit.KryptonLabel)
            _label = value
        End Set
    End Property

    Private Sub LinkClicked(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Link.LinkClicked
        ' Nothing happens without an attached box or while it is read-only.
        If PeriodTextBox Is Nothing OrElse PeriodTextBox.ReadOnly Then Return
        PeriodTextBox.Text = PeriodSelector.SelectValue(PeriodTextBox.Text)
        PeriodTextBox.Focus()
    End Sub

    Private Sub _periodTextBox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles _periodTextBox.KeyDown
        If e.KeyCode = Keys.F5 Then LinkClicked(Me, Nothing)
    End Sub

    ''' <summary>
    ''' Keeps the link and its label shown or hidden together with the box.
    ''' </summary>
    Private Sub _periodTextBox_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _periodTextBox.VisibleChanged
        Me.Visible = _periodTextBox.Visible
        If _label IsNot Nothing Then _label.Visible = _periodTextBox.Visible
    End Sub

    Private Sub PeriodLink_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Without a box, the link keeps its designer size and position.
        If _periodTextBox Is Nothing Then Return
        Me.TabStop = False
        Me.Link.TabStop = False
        If _label IsNot Nothing Then _label.TabStop = False
        Me.Size = New System.Drawing.Size(22, 22)
        Me.Location = New System.Drawing.Point(_periodTextBox.Location.X + _periodTextBox.Width, _periodTextBox.Location.Y)
    End Sub
End Class
