' Provides an editing part for DOL records within the UIGenPart framework. The form keeps one DOL
' business object in the inherited _obj field and binds it to DOLBindingSource. Commands first
' pass through RouteCommand, which opens the linked document or prepares a new, cloned or deleted
' record, storing the command name in WP.Tag. CommitCommand later either saves the edited object
' when the state is DataAccept or executes that stacked command. Existence checks read the key
' from IdTextBox rather than from the bound object, and DOLInfoList's cache is invalidated
' whenever the record list may have changed.
Imports Csla
Imports velvatix.Helper
Imports velvatix.BO.DM

Namespace DM
Public Class DOLUI
    Inherits UIGenPart

#Region "Private Fields"
    ''' <summary>
    ''' Typed view over the inherited _obj field, so assigning _DOL replaces the object the base
    ''' class works with; BindBO must follow for the form to display it.
    ''' </summary>
    Private Property _DOL() As DOL
        Get
            Return CType(_obj, DOL)
        End Get
        Set(ByVal value As DOL)
            _obj = value
        End Set
    End Property
#End Region

#Region "Public Methods & Properties"
    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Starts with a blank object so _DOL is not Nothing before Load or any command runs.
        _DOL = DOL.BlankDOL()
    End Sub
    Private Sub DOLUI_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Binding comes before UIReset because UIReset reads _DOL to decide whether btnView is
        ' enabled.
        BindBO()
        UIReset()
    End Sub

    Overrides ReadOnly Property PartTitle() As String
        Get
            Return SatResourceProxy.ResStr("Document Links")
        End Get
    End Property

    Overrides ReadOnly Property Image() As Image
        Get
            Return SatResourceProxy.ResImg("imgDocument", Nothing)
        End Get
    End Property
    Private Sub CommitCommand() Handles MyBase.onCommandCommit
        Dim Saved As Boolean
        Dim ListChanged As Boolean
        'Get the command from wp.tag
        Dim StackedCmd As Object = WP.Tag
        ' In DataAccept the edit is being confirmed, so the stacked command is completed only if
        ' the save succeeded; a failed save leaves it pending.
        If _state = State.DataAccept Then
            Saved = SaveDOL()
            If Saved Then Me.Complete(StackedCmd)
        Else
            Execute(StackedCmd)
            ' Only these commands change which records exist or their listed data, so only they
            ' drop the cached DOLInfoList.
            Select Case StackedCmd
                Case "Create", "Delete", "Copy", "Amend"
                    ListChanged = True
            End Select
            If ListChanged Then DOLInfoList.InvalidateCache()
        End If

    End Sub
    ''' <summary>
    ''' Performs the actions that correspond to the cmd case value.
    ''' </summary>
    ''' <param name="cmd"></param>
    ''' <remarks>The RouteCommand acts just before the command is stacked.  It is used
    ''' to test various conditions (such as dirty data, valid keys, etc) or to process commands
    ''' that apply to this UI.  
    ''' </remarks>
    Protected Overrides Sub RouteCommand(ByVal cmd As String)
        Try
            Select Case cmd
                Case "Document"
                    Me.Cursor = Cursors.WaitCursor
                    Dim docUrl As String = _DOL.GetDocURL()
                    ' The document is launched only when the key exists in the database and the
                    ' path from GetDocURL names an existing file; otherwise nothing happens.
                    If BOExists() AndAlso My.Computer.FileSystem.FileExists(docUrl) Then
                        Process_Launcher.Process_Start(docUrl)
                    End If
                    Me.Cursor = Cursors.Arrow
                Case "Create"
                    ' A fresh object replaces the bound one, UIAmend switches to editing, and the
                    ' name stored in WP.Tag lets CommitCommand finish the command later.
                    _DOL = DOL.NewDOL(False)
                    BindBO()
                    UIAmend()
                    WP.Tag = cmd
                    DOCInfoList.InvalidateCache()
                Case "Copy"
                    ' Copying requires the key in IdTextBox to exist in the database; otherwise
                    ' the command is ignored.
                    If BOExists() Then
                        _DOL = _DOL.CloneDOL()
                        BindBO()
                        UIAmend()
                        WP.Tag = cmd
                        DOCInfoList.InvalidateCache()
                    End If
                Case "Delete"
                    If BOExists() Then
                        If ConfirmDialog.Confirm(SatResourceProxy.ResStr("Do you want to delete {0}-{1}?"), _DOL.Id, _DOL.Title) = System.Windows.Forms.DialogResult.OK Then
                            ' DeleteBO deletes by the trimmed IdTextBox text, while the message
                            ' below still reads Id and Title from the in-memory _DOL.
                            If DeleteBO() Then
                                DOLInfoList.InvalidateCache()
                                SendMsg(SatResourceProxy.ResStr("Record {0}-{1} has been deleted"), _DOL.Id, _DOL.Title)
                            End If
                        End If

                    End If
                Case Else
                    ' Commands not handled here fall through to the base class routing.
                    MyBase.RouteCommand(cmd)
            End Select
        Catch ex As Exception
            Me.Cursor = Cursors.Arrow
            SendMsg(ex)
        End Try
        ' Restores the cursor on every path, including commands that never set the wait cursor.
        Me.Cursor = Cursors.Arrow
    End Sub
#End Region

#Region "Protected Methods"
    'Determine if the DOL specified by the key field allready exists in the database.
    Protected Overrides Function BOExists() As Boolean
        ' The key comes from the trimmed IdTextBox text, passed through StrUtilities.Nz with 0.
        Return DOL.Exists(StrUtilities.Nz(IdTextBox.Text.Trim, 0))
    End Function
    ''' <summary>
    ''' Place a clone of the specified object on the UI for editing.
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub Copy()
        Try
            _DOL = _DOL.CloneDOL
            BindBO()
            UIAmend()
        Catch ex As Exception
            SendMsg(ex.Message)
        End Try

    End Sub
    'Create a new DOL and bind it to the datasource/UI
    Protected Overrides Function NewBO() As Boolean
        Dim Success As Boolean = False
        Try
            _DOL = DOL.NewDOL(False)
            Success = True
            BindBO()
        Catch ex As Exception
            SendMsg(ex.Message)
        End Try
        Return Success
    End Function
    'Retrieve the selected DOL and bind it to the datasource/UI.
    Protected Overrides Function GetBO() As Boolean
        Dim Success As Boolean = False
        Try
            ' If loading throws, _DOL and the binding stay unchanged and False is returned.
            _DOL = DOL.GetBO(IdTextBox.Text.Trim)
            Success = True
            BindBO()
        Catch ex As Exception
            SendMsg(ex.Message)
        End Try
        Return Success
    End Function

    Protected Overrides Function DeleteBO() As Boolean
        Dim Success As Boolean = False
        Try
            DOL.DeleteDOL(IdTextBox.Text.Trim)
            Success = True
        Catch ex As Exception
            SendMsg(ex.Message)
        End Try
        Return Success

    End Function

    Private Function SaveDOL() As Boolean
        Dim Success As Boolean = False
        Try
            ' ApplyEdit commits the pending edit before Save. Save returns a new object, which
            ' must replace _DOL and be rebound, or the form would keep editing the old instance.
            _DOL.ApplyEdit()
            _DOL = _DOL.Save()
            Success = True
            BindBO()
        Catch ex As Exception
            SendMsg(ex.Message)
        End Try
        Return Success
    End Function
    'Bind the datasources
    Protected Overrides Sub BindBO()

        Me.DOLBindingSource.DataSource = _DOL
    End Sub
    'Reset UI according to WebParts states
    Protected Overrides Sub UIReset()
        MyBase.UIReset()
        ' Uses the same test as the "Document" command, so the view button is enabled only when
        ' launching would actually happen.
        If BOExists() AndAlso My.Computer.FileSystem.FileExists(_DOL.GetDocURL()) Then
            btnView.Enabled = True
        End If

    End Sub
    Protected Overrides Sub FocusFirstKey()
        DocIdTextBox.Focus()
    End Sub
    Protected Overrides Sub FocusDataFields()
        DocIdTextBox.Focus()
    End Sub
    'Clean up after a cancelled edit.
    Protected Overrides Sub CancelEdit()
        _DOL.CancelEdit()
    End Sub
    Protected Overrides Function GetMyReportDataset() As System.Collections.Generic.List(Of System.Data.DataTable)
        ' The cache is invalidated first so the report reflects current data; the DOLInfo list is
        ' then shredded into a single DataTable.
        DOLInfoList.InvalidateCache()
        Dim dolInfos As List(Of DOLInfo) = DOLInfoList.GetDOLInfoList.ToList
        Dim shredder = New BO.ObjectShredder(Of DOLInfo)
        Dim mydatatables As New List(Of DataTable)
        mydatatables.Add(shredder.Shred(dolInfos, Nothing, LoadOption.OverwriteChanges))
        Return mydatatables
    End Function
    Protected Overrides Sub TransferIn()
        Try
            DOLInfoList.InvalidateCache()
            ' The transfer dialog is built with "Id" as the key, a blank DOL as the template and a
            ' localized prompt, then shown modally.
            Dim tf As New TIDL(Of DOL)( _
                                      "Id", _
                                        DOL.BlankDOL, _
                                SatResourceProxy.ResStr("TransferInPrompt"))
            tf.ShowDialog()
        Catch ex As Exception
            SendMsg(ex.Message)
        End Try
    End Sub


#End Region

    Private Sub btnView_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnView.Click
        ' The button reuses the "Document" command path, so the existence and file checks and
        ' cursor handling apply.
        RouteCommand("Document")
    End Sub
End Class
End Namespace
