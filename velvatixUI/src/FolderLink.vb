''' <summary>
''' Adds a small folder link that sits at the right edge of an assigned Krypton text box. A click,
''' or F5 in the box, behaves in one of two ways. If the box is read-only, the folder named in the
''' box is opened in Explorer. Otherwise a FolderBrowserDialog starts at the current text and writes
''' the chosen path back when the user confirms. The text box and an optional label are set through
''' designer-visible properties, and WithEvents fields let the control follow the box's key presses
''' and visibility. Load shows "..." in the designer, and at run time swaps that for an image and
''' removes the pieces from tab order.
''' </summary>
Public Class FolderLink

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Private WithEvents _folderTextBox As ComponentFactory.Krypton.Toolkit.KryptonTextBox = Nothing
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
    Public Property FolderTextBox() As ComponentFactory.Krypton.Toolkit.KryptonTextBox
        Get
            Return _folderTextBox
        End Get
        Set(ByVal value As ComponentFactory.Krypton.Toolkit.KryptonTextBox)
            _folderTextBox = value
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


    Private Sub LinkClicked(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FolderKLink.LinkClicked
        If FolderTextBox Is Nothing Then Return
        ' For a read-only box, a click opens the shown folder instead of editing it. An empty text
        ' does nothing, and any exception from starting Explorer is swallowed.
        If FolderTextBox.ReadOnly Then
            Try
                If Not String.IsNullOrEmpty(FolderTextBox.Text) Then
                    Process.Start("Explorer.exe", FolderTextBox.Text)
                End If
            Catch ex As Exception
            End Try
            ' Returning here keeps the folder dialog from opening over a read-only box.
            Return
        End If
        Dim folderPicker As New FolderBrowserDialog
        ' The dialog opens at whatever path the box already holds.
        folderPicker.SelectedPath = FolderTextBox.Text
        folderPicker.ShowNewFolderButton = True
        ' On Cancel the box keeps its old text.
        If folderPicker.ShowDialog = DialogResult.OK Then
            FolderTextBox.Text = folderPicker.SelectedPath
        End If
        ' Focus returns to the box whether or not a folder was chosen.
        FolderTextBox.Focus()
    End Sub

    ''' <summary>
    ''' F5 in the folder box acts like a click.
    ''' </summary>
    Private Sub _folderTextBox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles _folderTextBox.KeyDown
        If e.KeyCode = Keys.F5 Then
            ' LinkClicked ignores its arguments, so passing Nothing for the event args is
            ' harmless.
            LinkClicked(Me, Nothing)
        End If
    End Sub

    Private Sub _folderTextBox_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _folderTextBox.VisibleChanged
        If _folderTextBox IsNot Nothing Then
            ' The link and its label hide and show together with the box.
            Me.Visible = _folderTextBox.Visible
        End If
        If _label IsNot Nothing Then
            _label.Visible = _folderTextBox.Visible
        End If
    End Sub

    Private Sub FolderLink_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' In the designer the link shows "..." text so it stays visible on the design surface. The
        ' run-time setup below is skipped there, but the sizing at the end still runs.
        If Me.DesignMode Then
            FolderKLink.Values.Text = "..."
        Else
            If FolderTextBox Is Nothing Then Return
            FolderTextBox.Tag = String.Empty

            ' At run time the text is cleared and the folder image stands in for it.
            FolderKLink.Values.Text = String.Empty
            Me.TabStop = False
            Me.FolderKLink.TabStop = False
            If _label IsNot Nothing Then
                _label.TabStop = False
            End If
            FolderKLink.Values.Image = Helper.SatResourceProxy.ResImg(("miniFolder"), Nothing)
        End If

        If _folderTextBox Is Nothing Then Return
        ' Position is set only once at Load, so later moves of the box are not followed.
        Me.Size = New System.Drawing.Size(22, 22)
        ' For example, a box at X=200, Y=8 with a width of 150 places the control at (350, 8).
        Me.Location = New System.Drawing.Point(_folderTextBox.Location.X + _folderTextBox.Width, _folderTextBox.Location.Y)
    End Sub
End Class
