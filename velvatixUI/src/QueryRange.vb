' A lookup control that ties two Krypton text boxes, holding the start and end of a range, to a
' range selection dialog. Clicking the Link control, or pressing F5 in either box, calls
' RangeSelector.SelectRange with the source code, both boxes' text and the prompt, but only when
' both boxes are set. At run time, Load clears both boxes' Tag, takes the control and its link out
' of the tab order and shows the link as an image. The control and an optional external link label
' follow the from box's visibility.
Imports System.ComponentModel
Imports ComponentFactory.Krypton.Toolkit
Imports velvatix.Helper

Public Class QueryRange

    Private _prompt As String = String.Empty
    Private WithEvents _fromTextBox As KryptonTextBox = Nothing
    Private WithEvents _toTextBox As KryptonTextBox = Nothing

    Private WithEvents _linkLabel As KryptonLinkLabel = Nothing

    Private _linkSource As IBindingList = Nothing
    Private _linkSourceCode As String = String.Empty

    <Bindable(False), _
        Browsable(True), _
        Category("Query Link Setup"), _
        Description("Prompt String of the dialog"), _
        DesignOnly(False), _
        [ReadOnly](False)> _
        Public Property Prompt() As String
        Get
            Return _prompt
        End Get
        Set(ByVal value As String)
            _prompt = value
        End Set
    End Property

    <Bindable(False), _
        Browsable(True), _
        Category("Query Link Setup"), _
        Description("Select the text box this query link attached to"), _
        DesignOnly(False), _
        [ReadOnly](False)> _
        Public Property FromTextBox() As KryptonTextBox
        Get
            Return _fromTextBox
        End Get
        Set(ByVal value As KryptonTextBox)
            _fromTextBox = value
        End Set
    End Property

    <Bindable(False), _
    Browsable(True), _
    Category("Query Link Setup"), _
    Description("Select the text box this query link attached to"), _
    DesignOnly(False), _
    [ReadOnly](False)> _
    Public Property ToTextBox() As KryptonTextBox
        Get
            Return _toTextBox
        End Get
        Set(ByVal value As KryptonTextBox)
            _toTextBox = value
        End Set
    End Property

    <Bindable(False), _
        Browsable(True), _
        Category("Query Link Setup"), _
        Description("T0-T9,A0-A9,...,CA,ND,AR,IR,NA,JD,CN,SN"), _
        DesignOnly(False), _
        [ReadOnly](False), _
        TypeConverterAttribute(GetType(LinkSourceCodes))> _
    Public Property LinkSourceCode() As String
        Get
            Return _linkSourceCode
        End Get
        Set(ByVal value As String)
            ' A null or empty value is ignored and the previous code is kept, so once a code such
            ' as "T0" is set, assigning "" leaves "T0" in place.
            If _linkSourceCode <> value And Not String.IsNullOrEmpty(value) Then
                _linkSourceCode = value
            End If
        End Set
    End Property

    <Bindable(False), _
        Browsable(True), _
        Category("Query Link Setup"), _
        Description("Krypton Link Label"), _
        DesignOnly(False), _
        [ReadOnly](False)> _
        Public Property LinkLabel() As KryptonLinkLabel
        Get
            Return _linkLabel
        End Get
        Set(ByVal value As KryptonLinkLabel)
            _linkLabel = value
        End Set
    End Property

    ''' <summary>
    ''' Hidden from the property grid, so it can only be assigned from code.
    ''' </summary>
    <Bindable(False), _
        Browsable(False), _
        Category("Query Link Setup"), _
        Description("Set this at runtime only. The list of the dialog"), _
        DesignOnly(True), _
        [ReadOnly](True)> _
        Public Property LinkSource() As IBindingList
        Get
            Return _linkSource
        End Get
        Set(ByVal value As IBindingList)
            _linkSource = value
        End Set
    End Property

    Private Sub LinkClicked(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Link.LinkClicked
        ' If either box is unassigned, a click or F5 does nothing.
        If FromTextBox Is Nothing OrElse ToTextBox Is Nothing Then
        Else
            ' Only the from box's state decides whether the lookup runs: a read-only or disabled from
            ' box blocks both the click and F5, whatever the state of the to box.
            If _fromTextBox.ReadOnly Or Not _fromTextBox.Enabled Then
                Return
            End If
            ' The from box's text is passed twice: as the range start and as the last argument.
            RangeSelector.SelectRange(_linkSourceCode, _
             _fromTextBox.Text, _toTextBox.Text, _prompt, _fromTextBox.Text)
        End If
    End Sub

    ''' <summary>
    ''' One handler serves both boxes; F5 goes through the click path, so it passes the same checks
    ''' as a mouse click.
    ''' </summary>
    Private Sub _rangeTextBox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles _fromTextBox.KeyDown, _toTextBox.KeyDown
        If e.KeyCode = Keys.F5 Then
            LinkClicked(Me, Nothing)
        End If
    End Sub

    Private Sub _fromTextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _fromTextBox.TextChanged

        ' Any edit to the from box clears the extra text shown on the link.
        Link.Values.ExtraText = String.Empty
    End Sub

    Private Sub _fromTextBox_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _fromTextBox.VisibleChanged
        ' Hiding the from box also hides this control and the external label, and showing it shows
        ' them again.
        Me.Visible = _fromTextBox.Visible
        If _linkLabel IsNot Nothing Then
            _linkLabel.Visible = _fromTextBox.Visible
        End If
    End Sub

    Private Sub QueryRange_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' In the designer, the boxes' Tag and the link's look are left as designed.
        If Me.DesignMode Then
            Return
        End If
        If FromTextBox Is Nothing Then
            Return
        End If
        If ToTextBox Is Nothing Then
            Return
        End If
        FromTextBox.Tag = String.Empty
        ToTextBox.Tag = String.Empty

        If FromTextBox Is Nothing OrElse ToTextBox Is Nothing Then
            Return
        End If
        ' Tab moves past the lookup without stopping on it; F5 in either box still opens it from
        ' the keyboard.
        Me.TabStop = False
        Link.TabStop = False

        ' The link shows only the lookup image, because its text is cleared.
        Link.Values.Image = SatResourceProxy.ResImg("miniLookup", Nothing)
        Link.Values.Text = String.Empty
    End Sub
End Class
