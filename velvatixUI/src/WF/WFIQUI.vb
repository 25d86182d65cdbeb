' Shows WFIInfo work items in GridEX1 as a UISheet. The constructor fetches the list from
' WFIInfoList. Load restores the saved grid layout or applies default decoration, clears filters
' and turns off unrelated context-menu entries. RefreshUIPart invalidates the list cache, then
' re-fetches and rebinds. RouteCommand handles "Examine" on the selected item, and row formatting
' shows a status image.
Imports velvatix.BO
Imports velvatix.BO.WF
Imports velvatix.Helper
Imports Janus.Windows.GridEX
Imports ComponentFactory.Krypton.Toolkit
Imports ComponentFactory.Krypton.Navigator


Namespace WF

    Partial Public Class WFIQUI
        Inherits UISheet


#Region " WFIInfo"


        Public Sub New(ByVal Args As velvatix.Helper.velvatixCmdArgs)

            ' This call is required by the Windows Form Designer.
            InitializeComponent()

            SecurityKey = GetType(velvatix.BO.WF.WFI).ToString
            ' The list is fetched before the form loads.
            _List = WFIInfoList.GetWFIInfoList
        End Sub

        Public Overrides Function GetIdValue() As Object
            Return "WFIQUI"
        End Function


        Private Sub WFIQUI_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
            Try
                ' If the saved layout fails to load, default properties, localisation and stored
                ' filters are applied instead. Errors there are only logged, so the form still
                ' opens.
                Me.CmsGridEx1.LoadLayout(Me.IsolatedFileName)
            Catch ex As Exception
                Try
                    GridExDecor.SetGridGlobalProperties(Me.GridEX1)
                    Localization.Localize(Me.GridEX1, Me.GetIdValue.ToString)
                    GridExDecor.Add_ViewlAllStoredFilters(Me.GridEX1)
                Catch ex2 As Exception
                    velvatix.Helper.TextLogger.Log(ex2)
                End Try
            End Try

            ' Runs after either path, so each load starts with no filters.
            GridExDecor.RemoveAllFilters(Me.GridEX1)

            GridExDecor.SetFirstCurrentCell(Me.GridEX1)
            Me.btnQuery.Visible = False

            Me.CmsGridEx1.cmnAccount.Enabled = False
            Me.CmsGridEx1.cmnTransaction.Enabled = False
            Me.CmsGridEx1.cmnAsset.Enabled = False
            Me.CmsGridEx1.cmnJournal.Enabled = False
            Me.CmsGridEx1.cmnMovement.Enabled = False

            UIFieldAuthorizator.Apply(Me.GridEX1)
        End Sub

        Public Overrides Sub RefreshUIPart()

            Me.Cursor = Cursors.WaitCursor
            ' The cache is invalidated before the fetch on the next line.
            velvatix.BO.WF.WFIInfoList.InvalidateCache()
            Me._List = velvatix.BO.WF.WFIInfoList.GetWFIInfoList()
            BindBO()
            GridExDecor.SetFirstCurrentCell(GridEX1)
            UIReset()
            Me.Cursor = Cursors.Arrow
        End Sub


        Protected Overrides Sub RouteCommand(ByVal cmd As String)
            Me.Cursor = Cursors.Arrow
            Try
                ' "Examine" builds the selected work item. Any error, including the no-selection
                ' stop, is passed to SendMsg instead of escaping.
                Select Case cmd
                    Case "Examine"
                        Dim itm As WFIInfo = Me.GetCurrentWFI()
                        itm.Construct()
                    Case Else
                        MyBase.RouteCommand(cmd)
                End Select
            Catch ex As Exception
                Me.SendMsg(ex)
            End Try

            Me.Cursor = Cursors.Arrow
        End Sub


        Private Function GetCurrentWFI() As WFIInfo
            ' DataRow is converted implicitly to WFIInfo. Return Nothing is reached only if
            ' BusinessRuleStop returns.
            If GridEX1.CurrentRow IsNot Nothing AndAlso GridEX1.CurrentRow.DataRow IsNot Nothing Then
                Return GridEX1.CurrentRow.DataRow
            Else
                ExceptionThower.BusinessRuleStop("Please select a Work Item to work with")
            End If
            Return Nothing
        End Function

        Protected Overrides Sub GridEX1_FormattingRow(ByVal sender As Object, ByVal e As Janus.Windows.GridEX.RowLoadEventArgs)

            MyBase.GridEX1_FormattingRow(sender, e)
            Try
                ' Only record rows get an image. Exceptions are swallowed, so one bad row does not
                ' stop formatting of the rest.
                If e.Row.RowType = Janus.Windows.GridEX.RowType.Record Then
                    e.Row.Cells("WitStatus").Image = GetImage_ByStatus(CType(e.Row.DataRow, WFIInfo).WitStatus)
                End If
            Catch ex As Exception
            End Try
        End Sub

        Protected Overrides Function GetImage_ByStatus(ByVal pStatus As String) As System.Drawing.Image
            ' Matching ignores case. For example, "done" becomes "DONE" and maps to Green, and any
            ' unlisted status maps to White.
            Select Case pStatus.ToUpper
                Case "REJECT"
                    Return MyBase.GetImage_ByStatus("Red")
                Case "DONE"
                    Return MyBase.GetImage_ByStatus("Green")
                Case Else
                    Return MyBase.GetImage_ByStatus("White")
            End Select
        End Function

#End Region


    End Class


End Namespace
