''' <summary>
''' Adds a small date-picking link that sits at the right edge of an assigned Krypton text box.
''' Clicking the link, or pressing F5 in the box, passes the box's current text to
''' DateSelector.SelectValue and writes the result back into the box. The text box and an optional
''' label are assigned through designer-visible properties, and WithEvents fields let the control
''' follow the box's key presses and visibility. Load only sets things up when a text box is already
''' assigned, so the designer must set that property before the control loads.
''' </summary>
Public Class CalendarLink
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub
    Private WithEvents _dateTextBox As ComponentFactory.Krypton.Toolkit.KryptonTextBox = Nothing
    Private WithEvents _label As ComponentFactory.Krypton.Toolkit.KryptonLabel = Nothing

    ''' <summary>
    ''' Select the text box this query link attached to
    ''' </summary>
    <System.ComponentModel.Category("Date Link Setup")> _
    <System.ComponentModel.Description("Select the text box this query link attached to")> _
    <System.ComponentModel.Browsable(True)> _
    <System.ComponentModel.Bindable(False)> _
    <System.ComponentModel.DesignOnly(False)> _
    <System.ComponentModel.ReadOnly(False)> _
    Public Property DateTextBox() As ComponentFactory.Krypton.Toolkit.KryptonTextBox
        Get
            Return _dateTextBox
        End Get
        Set(ByVal value As ComponentFactory.Krypton.Toolkit.KryptonTextBox)
            _dateTextBox = value
        End Set
    End Property

    <System.ComponentModel.Category("Date Link Setup")> _
    <System.ComponentModel.Description("Krypton Label")> _
    <System.ComponentModel.Browsable(True)> _
    <System.ComponentModel.Bindable(False)> _
    <System.ComponentModel.DesignOnly(False)> _
    <System.ComponentModel.ReadOnly(False)> _
    Public Property LinkLabel() As ComponentFactory.Krypton.Toolkit.KryptonLabel
        Get
            Return _label
        End Get
        Set(ByVal value As ComponentFactory.Krypton.Toolkit.KryptonLabel)
            _label = value
        End Set
    End Property


    Private Sub LinkClicked(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DateLink.LinkClicked
        ' Without an assigned box there is nothing to fill, so the click is ignored.
        If DateTextBox Is Nothing Then Return
        ' A read-only box is never overwritten.
        If DateTextBox.ReadOnly Then Return
        ' The existing text is handed to the selector, and whatever the selector returns replaces
        ' the box's text.
        DateTextBox.Text = DateSelector.SelectValue(DateTextBox.Text)
        ' Focus goes back to the box so the user can keep typing after picking a date.
        DateTextBox.Focus()
    End Sub

    Private Sub _dateTextBox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles _dateTextBox.KeyDown
        If e.KeyCode = Keys.F5 Then
            ' LinkClicked never reads its arguments, so passing Nothing for the event args is
            ' harmless.
            LinkClicked(Me, Nothing)
        End If
    End Sub

    Private Sub _dateTextBox_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _dateTextBox.VisibleChanged
        If _dateTextBox IsNot Nothing Then
            ' The link and its label follow the box's visibility, so hiding the field also hides
            ' its picker.
            Me.Visible = _dateTextBox.Visible
        End If
        If _label IsNot Nothing Then
            _label.Visible = _dateTextBox.Visible
        End If
    End Sub

    Private Sub CalendarLink_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If DateTextBox Is Nothing Then Return

        DateTextBox.Tag = String.Empty
        ' The control, the link and the label are all taken out of tab order, so Tab moves between
        ' the real input fields only.
        Me.TabStop = False
        Me.DateLink.TabStop = False
        If _label IsNot Nothing Then
            _label.TabStop = False
        End If
        DateLink.Values.Image = Helper.SatResourceProxy.ResImg(("miniCalendar"), Nothing)

        If _dateTextBox Is Nothing Then Return
        ' Position is computed once at Load and does not follow the box if it moves or resizes
        ' later.
        Me.Size = New System.Drawing.Size(22, 22)
        ' For example, a box at X=10, Y=40 with a width of 120 puts this control at (130, 40).
        Me.Location = New System.Drawing.Point(_dateTextBox.Location.X + _dateTextBox.Width, _dateTextBox.Location.Y)
    End Sub
End Class
