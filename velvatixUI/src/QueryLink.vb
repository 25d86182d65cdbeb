Imports System.ComponentModel
Imports ComponentFactory.Krypton.Toolkit
Imports velvatix.Helper

''' <summary>
''' Link placed beside LinkTextBox. A click or F5 in the box opens the lookup of LinkSourceCode
''' and writes the picked code into the box and its description into DescriptionLabel and
''' DescriptionTextBox; a code typed or bound into the box shows its description too.
''' </summary>
Public Class QueryLink
    Inherits UserControl

    ''' <summary>
    ''' Link fills the whole control, and its "..." text is only a fallback caption: QueryLink_Load
    ''' clears it once the lookup image is found.
    ''' </summary>
    Friend WithEvents Link As New KryptonLinkLabel With {.Dock = DockStyle.Fill, .Text = "..."}
    ''' <summary>
    ''' Because this field is WithEvents, assigning LinkTextBox moves the KeyDown, TextChanged and
    ''' VisibleChanged handlers to the new box, and assigning Nothing leaves them unhooked.
    ''' </summary>
    Private WithEvents _linkTextBox As KryptonTextBox = Nothing
    Private _descriptionLabel As KryptonLabel = Nothing
    Private _descriptionTextBox As KryptonTextBox = Nothing
    Private _linkLabel As KryptonLabel = Nothing
    Private _linkSourceCode As String = String.Empty
    Private _prompt As String = String.Empty
    ''' <summary>
    ''' Cached codes of the current source. Nothing means Items must read them again; it is reset
    ''' when LinkSourceCode changes and before every lookup.
    ''' </summary>
    Private _items As List(Of IInfo)

    Public Sub New()
        Size = New Drawing.Size(22, 22)
        Controls.Add(Link)
    End Sub

    <Category("Query Link Setup"), Description("Select the text box this query link attached to")> _
    Public Property LinkTextBox() As KryptonTextBox
        Get
            Return _linkTextBox
        End Get
        Set(ByVal value As KryptonTextBox)
            _linkTextBox = value
        End Set
    End Property

    <Category("Query Link Setup"), Description("The label that shows the description of the code")> _
    Public Property DescriptionLabel() As KryptonLabel
        Get
            Return _descriptionLabel
        End Get
        Set(ByVal value As KryptonLabel)
            _descriptionLabel = value
        End Set
    End Property

    <Category("Query Link Setup"), Description("The text box that shows the description of the code")> _
    Public Property DescriptionTextBox() As KryptonTextBox
        Get
            Return _descriptionTextBox
        End Get
        Set(ByVal value As KryptonTextBox)
            _descriptionTextBox = value
        End Set
    End Property

    <Category("Query Link Setup"), Description("Krypton Label")> _
    Public Property LinkLabel() As KryptonLabel
        Get
            Return _linkLabel
        End Get
        Set(ByVal value As KryptonLabel)
            _linkLabel = value
        End Set
    End Property

    <Category("Query Link Setup"), Description("T0-T9,A0-A9,...,CA,ND,AR,IR,NA,JD,CN,SN"), TypeConverter(GetType(LinkSourceCodes))> _
    Public Property LinkSourceCode() As String
        Get
            Return _linkSourceCode
        End Get
        Set(ByVal value As String)
            _linkSourceCode = value
            ' Dropping the cache makes the next Items call read the list of the new source rather
            ' than return the codes of the old one.
            _items = Nothing
        End Set
    End Property

    <Category("Query Link Setup"), Description("Prompt String of the dialog")> _
    Public Property Prompt() As String
        Get
            Return _prompt
        End Get
        Set(ByVal value As String)
            _prompt = value
        End Set
    End Property

    ''' <summary>
    ''' The codes of the link source, read once: the document register for "DOC", else the codes
    ''' stored for the source.
    ''' </summary>
    Private Function Items() As List(Of IInfo)
        If _items Is Nothing Then
            If _linkSourceCode = "DOC" Then
                _items = BO.DM.DOCInfoList.GetDOCInfoList().Cast(Of IInfo).ToList
            Else
                _items = BO.LinkSourceInfoList.GetLinkSourceInfoList(_linkSourceCode).Cast(Of IInfo).ToList
            End If
        End If
        Return _items
    End Function

    Private Sub LinkClicked(ByVal sender As Object, ByVal e As EventArgs) Handles Link.LinkClicked
        ' No lookup happens when no box is attached or the box is read-only or disabled, so the
        ' link cannot change a field the user may not edit.
        If _linkTextBox Is Nothing OrElse _linkTextBox.ReadOnly OrElse Not _linkTextBox.Enabled Then Return
        ' Clearing the cache, and for "DOC" the register's own cache too, lets each lookup show
        ' codes stored since the last read; TextChanged, by contrast, reuses whatever list is
        ' cached.
        _items = Nothing
        If _linkSourceCode = "DOC" Then BO.DM.DOCInfoList.InvalidateCache()
        ' The box's text is the starting code of the lookup, and code and description are read
        ' back only when SelectValue returns True; on cancel the box is left as it was.
        Dim code As String = _linkTextBox.Text
        Dim description As String = String.Empty
        If LinkSelector.SelectValue(Items(), code, description, _prompt) Then
            ' Setting the text fires TextChanged, which looks the description up in the list;
            ' ShowDescription then writes the one the selector returned.
            _linkTextBox.Text = code
            ShowDescription(description)
        End If
        _linkTextBox.Focus()
    End Sub

    Private Sub _linkTextBox_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles _linkTextBox.KeyDown
        ' F5 takes the same path as a click, so the same checks on a missing, read-only or
        ' disabled box apply; LinkClicked ignores the event arguments it receives.
        If e.KeyCode = Keys.F5 Then LinkClicked(Me, Nothing)
    End Sub

    Private Sub _linkTextBox_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles _linkTextBox.TextChanged
        ' The designer has no data to read, so the lookup is skipped there.
        If DesignMode Then Return
        ' The trimmed text is compared with each code, so " A1 " finds the code "A1"; text
        ' matching no code, including empty text, clears the description.
        Dim info As IInfo = Items().FirstOrDefault(Function(i) i.Code = _linkTextBox.Text.Trim)
        ShowDescription(If(info Is Nothing, String.Empty, info.Description))
    End Sub

    Private Sub ShowDescription(ByVal description As String)
        ' Either target may be unset, and each one that is set receives the same text.
        If _descriptionLabel IsNot Nothing Then _descriptionLabel.Values.Text = description
        If _descriptionTextBox IsNot Nothing Then _descriptionTextBox.Text = description
    End Sub

    ''' <summary>
    ''' Keeps the link and its label shown or hidden together with the box.
    ''' </summary>
    Private Sub _linkTextBox_VisibleChanged(ByVal sender As Object, ByVal e As EventArgs) Handles _linkTextBox.VisibleChanged
        ' The control follows the box's Visible value, so hiding the box also hides the link and,
        ' when set, its label.
        Visible = _linkTextBox.Visible
        If _linkLabel IsNot Nothing Then _linkLabel.Visible = _linkTextBox.Visible
    End Sub

    Private Sub QueryLink_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        ' Layout is done only at run time and only with a box attached; otherwise the control
        ' keeps its designer size and place.
        If DesignMode OrElse _linkTextBox Is Nothing Then Return
        TabStop = False
        Link.TabStop = False
        Link.Values.Image = SatResourceProxy.ResImg("miniLookup", Nothing)
        If Link.Values.Image IsNot Nothing Then Link.Values.Text = String.Empty
        ' The link sits flush against the box's right edge: a box at (100, 40) that is 150 wide
        ' puts this 22 by 22 control at (250, 40).
        Size = New Drawing.Size(22, 22)
        Location = New Drawing.Point(_linkTextBox.Location.X + _linkTextBox.Width, _linkTextBox.Location.Y)
    End Sub

End Class
