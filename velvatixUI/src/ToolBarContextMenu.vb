' Builds a right-click menu that resizes and restyles the buttons of one ToolStrip. Setting Target
' attaches the menu to that strip. Each click passes its item's Name to RouteCommand, which
' updates the strip's buttons, and then stores the same Name in ActionBar's size or mode field.
' Menu text is localized every time the menu opens, and the Properties item starts hidden.
Imports velvatix.Helper

Public Class ToolBarContextMenu
    Inherits System.ComponentModel.Component

#Region " Component Designer generated code "

    ''' <summary>
    ''' Adding the component to the container lets that container dispose it along with the menu it
    ''' owns.
    ''' </summary>
    Public Sub New(ByVal container As System.ComponentModel.IContainer)
        MyClass.New()

        'Required for Windows.Forms Class Composition Designer support
        If Not (container Is Nothing) Then
            container.Add(Me)
        End If

    End Sub

    Public Sub New()
        MyBase.New()

        'This call is required by the Component Designer.
        InitializeComponent()

    End Sub

    'Component overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes sure the base disposal still runs if disposing the menu's
        ' container throws.
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Component Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Component Designer
    'It can be modified using the Component Designer.  Do not modify it
    'using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.CMS = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.cmLargeButton = New System.Windows.Forms.ToolStripMenuItem
        Me.cmSmallButton = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.cmTextOnly = New System.Windows.Forms.ToolStripMenuItem
        Me.cmPicOnly = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.cmPicLeft = New System.Windows.Forms.ToolStripMenuItem
        Me.cmPicAbove = New System.Windows.Forms.ToolStripMenuItem
        Me.cmProperties = New System.Windows.Forms.ToolStripMenuItem
        Me.CMS.SuspendLayout()
        '
        'CMS
        '
        Me.CMS.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cmLargeButton, Me.cmSmallButton, Me.ToolStripSeparator2, Me.cmTextOnly, Me.cmPicOnly, Me.ToolStripSeparator1, Me.cmPicLeft, Me.cmPicAbove, Me.cmProperties})
        Me.CMS.Name = "cmsToolBar"
        Me.CMS.Size = New System.Drawing.Size(166, 170)
        '
        'cmLargeButton
        '
        Me.cmLargeButton.Name = "cmLargeButton"
        Me.cmLargeButton.Size = New System.Drawing.Size(165, 22)
        Me.cmLargeButton.Text = "Large"
        '
        'cmSmallButton
        '
        Me.cmSmallButton.Name = "cmSmallButton"
        Me.cmSmallButton.Size = New System.Drawing.Size(165, 22)
        Me.cmSmallButton.Text = "Small"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(162, 6)
        '
        'cmTextOnly
        '
        Me.cmTextOnly.Name = "cmTextOnly"
        Me.cmTextOnly.Size = New System.Drawing.Size(165, 22)
        Me.cmTextOnly.Text = "Text"
        '
        'cmPicOnly
        '
        Me.cmPicOnly.Name = "cmPicOnly"
        Me.cmPicOnly.Size = New System.Drawing.Size(165, 22)
        Me.cmPicOnly.Text = "Picture"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(162, 6)
        '
        'cmPicLeft
        '
        Me.cmPicLeft.Name = "cmPicLeft"
        Me.cmPicLeft.Size = New System.Drawing.Size(165, 22)
        Me.cmPicLeft.Text = "Picture Left"
        '
        'cmPicAbove
        '
        Me.cmPicAbove.Name = "cmPicAbove"
        Me.cmPicAbove.Size = New System.Drawing.Size(165, 22)
        Me.cmPicAbove.Text = "Picture Above"
        '
        'cmProperties
        '
        Me.cmProperties.Name = "cmProperties"
        Me.cmProperties.Size = New System.Drawing.Size(165, 22)
        Me.cmProperties.Text = "Properties"
        Me.cmProperties.Visible = False
        Me.CMS.ResumeLayout(False)

    End Sub
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents cmProperties As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' This one menu instance is handed to whichever strip is assigned through Target.
    ''' </summary>
    Friend WithEvents CMS As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    ''' <summary>
    ''' Item Names act both as command keys in RouteCommand and as the values stored in ActionBar,
    ''' so renaming an item changes what gets stored.
    ''' </summary>
    Public WithEvents cmLargeButton As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents cmSmallButton As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents cmTextOnly As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents cmPicOnly As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents cmPicLeft As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents cmPicAbove As System.Windows.Forms.ToolStripMenuItem

#End Region


    'Move cmsToolBar to a specific toolbar. You need to manually connect it to that ToolBar's Parent
    Private _target As System.Windows.Forms.ToolStrip
    Public Property Target() As System.Windows.Forms.ToolStrip
        Get
            Return _target
        End Get
        Set(ByVal Value As System.Windows.Forms.ToolStrip)
            ' A Nothing value is ignored, so Target cannot be cleared once set. A strip assigned
            ' earlier keeps its reference to this menu.
            If Not Value Is Nothing Then
                _target = Value
                _target.ContextMenuStrip = Me.CMS
            End If
        End Set
    End Property

    ''' <summary>
    ''' The buttons are restyled before the choice is recorded. The choice is still recorded when no
    ''' Target is set, because RouteCommand then returns without doing anything.
    ''' </summary>
    Private Sub cmLargeButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmLargeButton.Click
        RouteCommand(cmLargeButton.Name)
        ActionBar._ActionBarSize = cmLargeButton.Name
    End Sub

    Private Sub cmSmallButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmSmallButton.Click
        RouteCommand(cmSmallButton.Name)
        ActionBar._ActionBarSize = cmSmallButton.Name
    End Sub
    ''' <summary>
    ''' The four display-mode items all share one ActionBar field, so the last one clicked wins.
    ''' Size choices go to a separate field.
    ''' </summary>
    Private Sub cmPicLeft_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmPicLeft.Click
        RouteCommand(cmPicLeft.Name)
        ActionBar._ActionBarMode = cmPicLeft.Name
    End Sub
    Private Sub cmPicAbove_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmPicAbove.Click
        RouteCommand(cmPicAbove.Name)
        ActionBar._ActionBarMode = cmPicAbove.Name
    End Sub
    Private Sub cmPicOnly_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmPicOnly.Click
        RouteCommand(cmPicOnly.Name)
        ActionBar._ActionBarMode = cmPicOnly.Name
    End Sub
    Private Sub cmTextOnly_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmTextOnly.Click
        RouteCommand(cmTextOnly.Name)
        ActionBar._ActionBarMode = cmTextOnly.Name
    End Sub

    ''' <summary>
    ''' Only ToolStripButton items change; separators and other item types are skipped. Any
    ''' exception is logged and swallowed, so buttons already changed keep their new style.
    ''' </summary>
    Private Sub RouteCommand(ByVal cmd As String)
        Try

            If _target Is Nothing Then Return


            For Each tb As System.Windows.Forms.ToolStripItem In _target.Items
                If TypeOf tb Is System.Windows.Forms.ToolStripButton Then

                    Select Case cmd
                        ' None shows images at their natural size, while SizeToFit scales them to
                        ' the strip's ImageScalingSize.
                        Case Me.cmLargeButton.Name : CType(tb, System.Windows.Forms.ToolStripButton).ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
                        Case Me.cmSmallButton.Name : CType(tb, System.Windows.Forms.ToolStripButton).ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.SizeToFit
                        Case Me.cmPicLeft.Name
                            CType(tb, System.Windows.Forms.ToolStripButton).DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.ImageAndText
                            CType(tb, System.Windows.Forms.ToolStripButton).TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
                        Case Me.cmPicAbove.Name
                            CType(tb, System.Windows.Forms.ToolStripButton).DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.ImageAndText
                            CType(tb, System.Windows.Forms.ToolStripButton).TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
                        ' Picture also resets scaling to None. For example, choosing Small and
                        ' then Picture brings back full-size images.
                        Case Me.cmPicOnly.Name : CType(tb, System.Windows.Forms.ToolStripButton).ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None : CType(tb, System.Windows.Forms.ToolStripButton).DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
                        Case Me.cmTextOnly.Name : CType(tb, System.Windows.Forms.ToolStripButton).DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
                    End Select
                End If
            Next

        Catch ex As Exception : TextLogger.Log(ex)
        End Try
    End Sub

    Private Sub cmProperties_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmProperties.Click
        ' _target is Nothing if Target was never set. This item is reachable only after something
        ' makes it Visible.
        PropertiesDialog.ShowPropertiesOf(_target)
    End Sub

    Private Sub CMS_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles CMS.Opening
        ' Localizing on every open picks up a language change made after the menu was built.
        Localization.LocalizeMenuStrip(CMS)
    End Sub
End Class
