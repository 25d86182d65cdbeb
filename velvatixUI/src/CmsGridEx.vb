Imports System.IO
Imports System.IO.IsolatedStorage
Imports Janus.Windows.GridEX

''' <summary>
''' The context menu of a list grid: it saves and loads the user's layout of the grid and hands its
''' items, by name, to the part as commands (CommandClick).
''' </summary>
Public Class CmsGridEx
    Inherits System.ComponentModel.Component

#Region " Component Designer generated code "

    ''' <summary>
    ''' The designer's constructor. Adding the component to the container lets the form dispose it
    ''' along with itself.
    ''' </summary>
    Public Sub New(ByVal container As System.ComponentModel.IContainer)
        MyClass.New()
        If Not (container Is Nothing) Then
            container.Add(Me)
        End If
    End Sub

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Disposing components also disposes the context menu, because the menu was created in that
    ''' container.
    ''' </summary>
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    ''' <summary>
    ''' Owns CMS; InitializeComponent passes it to the menu's constructor.
    ''' </summary>
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.CMS = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.cmnSaveLayout = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.cmnAccount = New System.Windows.Forms.ToolStripMenuItem
        Me.cmnTransaction = New System.Windows.Forms.ToolStripMenuItem
        Me.cmnAsset = New System.Windows.Forms.ToolStripMenuItem
        Me.cmnJournal = New System.Windows.Forms.ToolStripMenuItem
        Me.cmnMovement = New System.Windows.Forms.ToolStripMenuItem
        Me.CMS.SuspendLayout()
        '
        'CMS
        '
        Me.CMS.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cmnSaveLayout, Me.ToolStripSeparator1, Me.cmnAccount, Me.cmnTransaction, Me.cmnAsset, Me.cmnJournal, Me.cmnMovement})
        Me.CMS.Name = "cmsGridEx"
        Me.CMS.Size = New System.Drawing.Size(166, 142)
        '
        'cmnSaveLayout
        '
        Me.cmnSaveLayout.Name = "cmnSaveLayout"
        Me.cmnSaveLayout.Size = New System.Drawing.Size(165, 22)
        Me.cmnSaveLayout.Text = "Save layout"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(162, 6)
        '
        'cmnAccount
        '
        Me.cmnAccount.Name = "cmnAccount"
        Me.cmnAccount.Size = New System.Drawing.Size(165, 22)
        Me.cmnAccount.Text = "Account"
        '
        'cmnTransaction
        '
        Me.cmnTransaction.Name = "cmnTransaction"
        Me.cmnTransaction.Size = New System.Drawing.Size(165, 22)
        Me.cmnTransaction.Text = "Transaction"
        '
        'cmnAsset
        '
        Me.cmnAsset.Name = "cmnAsset"
        Me.cmnAsset.Size = New System.Drawing.Size(165, 22)
        Me.cmnAsset.Text = "Asset"
        '
        'cmnJournal
        '
        Me.cmnJournal.Name = "cmnJournal"
        Me.cmnJournal.Size = New System.Drawing.Size(165, 22)
        Me.cmnJournal.Text = "Journal"
        '
        'cmnMovement
        '
        Me.cmnMovement.Name = "cmnMovement"
        Me.cmnMovement.Size = New System.Drawing.Size(165, 22)
        Me.cmnMovement.Text = "Movement"
        Me.CMS.ResumeLayout(False)

    End Sub
    ''' <summary>
    ''' Becomes the ContextMenuStrip of the grid set as Target, so the grid shows these items on
    ''' right-click.
    ''' </summary>
    Friend WithEvents CMS As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Public WithEvents cmnSaveLayout As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents cmnAccount As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents cmnTransaction As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents cmnAsset As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents cmnJournal As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents cmnMovement As System.Windows.Forms.ToolStripMenuItem

#End Region

    ''' <summary>
    ''' Raised with the name of the item clicked.
    ''' </summary>
    Public Event CommandClick(ByVal cmd As String)

    ''' <summary>
    ''' The grid whose layout SaveLayout and LoadLayout use. Target must be set before either call.
    ''' </summary>
    Private _target As GridEX
    Public Property Target() As GridEX
        Get
            Return _target
        End Get
        Set(ByVal Value As GridEX)
            ' Nothing is ignored and the previous grid is kept. A new grid gets the same menu, and
            ' the earlier grid still shows it too.
            If Not Value Is Nothing Then
                _target = Value
                _target.ContextMenuStrip = Me.CMS
            End If
        End Set
    End Property

    ''' <summary>
    ''' One handler serves all six items, Save layout included. This class does not save anything
    ''' itself on a click, so the part receiving CommandClick decides what each item does.
    ''' </summary>
    Private Sub Item_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
        cmnSaveLayout.Click, cmnAccount.Click, cmnTransaction.Click, cmnAsset.Click, cmnJournal.Click, cmnMovement.Click
        ' Raises the item's Name, such as "cmnAccount", not its caption. Renaming an item
        ' therefore changes the command the part receives.
        RaiseEvent CommandClick(CType(sender, System.Windows.Forms.ToolStripItem).Name)
    End Sub

    ''' <summary>
    ''' Writes the grid's layout to the file of the user's isolated storage.
    ''' </summary>
    Public Sub SaveLayout(ByVal fileName As String)
        ' The store is per user and per assembly. FileMode.Create replaces an earlier layout of
        ' the same name.
        Using store As IsolatedStorageFile = IsolatedStorageFile.GetUserStoreForAssembly,
              stream As New IsolatedStorageFileStream(fileName, FileMode.Create, FileAccess.Write, store)
            _target.SaveLayoutFile(stream)
        End Using
    End Sub

    ''' <summary>
    ''' Gives the grid the layout saved in the file of the user's isolated storage; throws when there
    ''' is no such file or it holds no layout.
    ''' </summary>
    Public Sub LoadLayout(ByVal fileName As String)
        ' Reads from the same per-user, per-assembly store that SaveLayout writes, so fileName
        ' must match the name used when saving.
        Using store As IsolatedStorageFile = IsolatedStorageFile.GetUserStoreForAssembly,
              stream As New IsolatedStorageFileStream(fileName, FileMode.Open, FileAccess.Read, store)
            _target.LoadLayoutFile(stream)
        End Using
    End Sub

End Class
