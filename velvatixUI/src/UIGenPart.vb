Imports ComponentFactory.Krypton.Toolkit
Imports velvatix.Helper

''' <summary>
''' The base of the single-record screens. The part's commands stand on ActionBar1; a command that
''' works on the record is stacked in WP.Tag, the work panel WP opens for editing, and OK or
''' OK-and-Close raise onCommandCommit for the screen to save and Complete it, or to Execute it.
''' </summary>
Public Class UIGenPart
    Inherits UIPart

    ''' <summary>
    ''' Ready: the record is shown. KeyEntry: the key of the stacked command is asked for.
    ''' DataAccept (Amend): the record is being edited and OK accepts it.
    ''' </summary>
    Public Enum State
        Ready = 0
        KeyEntry = 1
        DataAccept = 2
        Amend = DataAccept
    End Enum

    Public Event onCommandCommit As EventHandler

    Protected _obj As Object
    Protected _state As State = State.Ready

    Public WithEvents WP As KryptonPanel
    Public WithEvents ActionBar1 As ActionBar
    Public WithEvents btnOK As KryptonButton
    Public WithEvents btnOKAndClose As KryptonButton
    Private ReadOnly ButtonsPanel As KryptonPanel

    Public Sub New()
        WP = New KryptonPanel With {.Name = "WP", .Dock = DockStyle.Fill, .AutoScroll = True}
        ActionBar1 = New ActionBar With {.Name = "ActionBar1", .Dock = DockStyle.Top}
        ButtonsPanel = New KryptonPanel With {.Name = "ButtonsPanel", .Dock = DockStyle.Bottom, .Height = 28}
        btnOK = New KryptonButton With {.Name = "btnOK", .Size = New Drawing.Size(90, 25)}
        btnOKAndClose = New KryptonButton With {.Name = "btnOKAndClose", .Size = New Drawing.Size(90, 25)}
        btnOK.Values.Text = "OK"
        btnOKAndClose.Values.Text = "OK and Close"
        ButtonsPanel.Controls.AddRange(New Control() {btnOK, btnOKAndClose})
        Part.Panel.Controls.AddRange(New Control() {WP, ButtonsPanel, ActionBar1})
    End Sub

    Public Overrides Property SecurityKey() As String
        Get
            ' Unless a screen sets its own, the key is the type of its business object.
            If String.IsNullOrEmpty(_securityKey) AndAlso _obj IsNot Nothing Then Return _obj.GetType.ToString
            Return _securityKey
        End Get
        Set(ByVal value As String)
            _securityKey = value
        End Set
    End Property

    ''' <summary>
    ''' The commands of the action bar: those the business object offers, else the standard ones.
    ''' </summary>
    Protected Overridable Function MyCommands() As String()
        Dim genObject As IGenPartObject = TryCast(_obj, IGenPartObject)
        Return If(genObject Is Nothing, Helper.Action.StandardReferenceCommands, genObject.myCommands)
    End Function

    Private Sub UIGenPart_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        If DesignMode Then Return
        ActionBar1.ShowCommands(MyCommands(), Me)
        WireKeys(WP)
        If UsrMan.Permission.isPermited(GetType(PS.TranslationDialog).ToString) Then WireLabelLocalizator()
        UIReset()
    End Sub

    Private Sub WireKeys(ByVal parent As Control)
        For Each c As Control In parent.Controls
            AddHandler c.KeyDown, AddressOf KeyDownHandler
            If Not TypeOf c Is KryptonTextBox Then WireKeys(c)
        Next
    End Sub

#Region " Commands "

    ''' <summary>
    ''' Escape drops the edit; the record commands are stacked and asked for or opened for editing;
    ''' the rest go to the host.
    ''' </summary>
    Protected Overrides Sub RouteCommand(ByVal cmd As String)
        Select Case cmd
            Case "Escape", "Cancel"
                If _state <> State.Ready Then
                    CancelEdit()
                    BindBO()
                    Complete(cmd)
                End If
            Case "Create", "Amend", "Copy", "Delete", "View"
                WP.Tag = cmd
                If BOExists() Then
                    Execute(cmd)
                Else
                    UIKeyEntry()
                End If
            Case "First", "Previous", "Next", "Last", "Query"
                If _state = State.Ready Then Navigate(cmd)
            Case "Report"
                ShowReport(GetMyReportDataset())
            Case "TransferIn"
                TransferIn()
            Case Else
                MyBase.RouteCommand(cmd)
        End Select
    End Sub

    ''' <summary>
    ''' Moves to another record of the business object's list, in the order of their codes: the
    ''' first, the one before or after the record shown, the last, or the one picked from the list.
    ''' </summary>
    Private Sub Navigate(ByVal cmd As String)
        Dim genObject As IGenPartObject = TryCast(_obj, IGenPartObject)
        If genObject Is Nothing OrElse genObject.myQueryList Is Nothing Then
            MyBase.RouteCommand(cmd)
            Return
        End If
        Dim records As List(Of IInfo) = genObject.myQueryList.Cast(Of IInfo).ToList
        If records.Count = 0 Then Return
        Dim current As Integer = records.FindIndex(Function(r) r.Code = _obj.ToString)
        Dim target As IInfo = Nothing
        Select Case cmd
            Case "First" : target = records.First
            Case "Last" : target = records.Last
            Case "Previous" : target = records(Math.Max(current - 1, 0))
            Case "Next" : target = records(If(current < 0, 0, Math.Min(current + 1, records.Count - 1)))
            Case "Query"
                Dim code As String = _obj.ToString
                If LinkSelector.SelectValue(records, code, Nothing, PartTitle) Then target = records.First(Function(r) r.Code = code)
        End Select
        If target Is Nothing Then Return
        Try
            _obj = genObject.GetBO(target.Code)
            BindBO()
            UIReset()
        Catch ex As Exception
            SendMsg(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Shows the part's report data, a tab per table.
    ''' </summary>
    Private Sub ShowReport(ByVal tables As List(Of DataTable))
        If tables Is Nothing Then Return
        Using report As New Form With {.Text = PartTitle, .Size = New Drawing.Size(800, 500), .StartPosition = FormStartPosition.CenterParent}
            Dim pages As New TabControl With {.Dock = DockStyle.Fill}
            For Each table As DataTable In tables
                Dim page As New TabPage(table.TableName)
                page.Controls.Add(New DataGridView With {.Dock = DockStyle.Fill, .DataSource = table, .ReadOnly = True, .AllowUserToAddRows = False})
                pages.TabPages.Add(page)
            Next
            report.Controls.Add(pages)
            report.ShowDialog()
        End Using
    End Sub

    ''' <summary>
    ''' Runs the stacked command on the record whose key is shown.
    ''' </summary>
    Public Sub Execute(ByVal cmd As String)
        Select Case cmd
            Case "Create"
                If BOExists() Then
                    SendMsg(SatResourceProxy.ResStr("The record already exists"))
                ElseIf NewBO() Then
                    UIAmend()
                End If
            Case "Amend"
                If GetBO() Then UIAmend()
            Case "Copy"
                If GetBO() Then Copy()
            Case "Delete"
                If DeleteBO() Then Complete(cmd)
            Case "View"
                If GetBO() Then Complete(cmd)
        End Select
    End Sub

    ''' <summary>
    ''' Ends the stacked command: the edit is kept and the screen shows the record again.
    ''' </summary>
    Public Sub Complete(ByVal cmd As String)
        If _obj IsNot Nothing AndAlso TypeOf _obj Is Csla.Core.IEditableBusinessObject Then CallByName(_obj, "ApplyEdit", CallType.Method)
        WP.Tag = Nothing
        UIReset()
    End Sub

    ''' <summary>
    ''' Opens the record for editing; OK accepts it, Escape drops it.
    ''' </summary>
    Public Sub UIAmend()
        If _obj IsNot Nothing AndAlso TypeOf _obj Is Csla.Core.IEditableBusinessObject Then CallByName(_obj, "BeginEdit", CallType.Method)
        SetState(State.DataAccept)
        FocusDataFields()
    End Sub

    Protected Sub UIKeyEntry()
        SetState(State.KeyEntry)
        FocusFirstKey()
    End Sub

    Protected Overrides Sub UIReset()
        MyBase.UIReset()
        SetState(State.Ready)
    End Sub

    ''' <summary>
    ''' The work panel, but for its readonly panels, is editable and OK enabled only while a command
    ''' is open; navigation keys are refused while the record is edited.
    ''' </summary>
    Private Sub SetState(ByVal value As State)
        _state = value
        _uiStage = If(value = State.DataAccept, PartStages.Amend, If(value = State.KeyEntry, PartStages.KeyEntry, PartStages.Ready))
        SetEditable(WP, value <> State.Ready)
        btnOK.Enabled = value <> State.Ready
        btnOKAndClose.Enabled = value <> State.Ready
    End Sub

    Private Sub SetEditable(ByVal parent As Control, ByVal editable As Boolean)
        For Each c As Control In parent.Controls
            If c.Name.StartsWith("readonly") Then
                SetEditable(c, False)
            ElseIf TypeOf c Is KryptonTextBox Then
                DirectCast(c, KryptonTextBox).ReadOnly = Not editable
            ElseIf TypeOf c Is KryptonCheckBox OrElse TypeOf c Is CheckBox Then
                c.Enabled = editable
            Else
                SetEditable(c, editable)
            End If
        Next
    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
        Validate()
        RaiseEvent onCommandCommit(Me, EventArgs.Empty)
    End Sub

    Private Sub btnOKAndClose_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOKAndClose.Click
        Validate()
        RaiseEvent onCommandCommit(Me, EventArgs.Empty)
        If _state = State.Ready Then Close()
    End Sub

#End Region

#Region " Label translation "

    ''' <summary>
    ''' Asks for the label's text in the translation dialog; what it returns becomes the user's
    ''' caption under the label's key.
    ''' </summary>
    Protected Overrides Function TranslateText(ByVal original As String, ByRef translated As String) As Boolean
        Using dialog As New PS.TranslationDialog
            dialog.OrgTextBox.Text = translated
            dialog.EnglishTextBox.Text = translated
            If dialog.ShowDialog() <> DialogResult.OK OrElse String.IsNullOrEmpty(dialog.EnglishTextBox.Text) Then Return False
            translated = dialog.EnglishTextBox.Text
        End Using
        SatResourceProxy.UserVocabulary(original) = translated
        Return True
    End Function

#End Region

#Region " Overridables "

    Protected Overridable Function BOExists() As Boolean
        Return False
    End Function

    Protected Overridable Function NewBO() As Boolean
        Return False
    End Function

    Protected Overridable Function GetBO() As Boolean
        Return False
    End Function

    Protected Overridable Function DeleteBO() As Boolean
        Return False
    End Function

    Protected Overridable Sub Copy()
    End Sub

    Protected Overridable Sub BindBO()
    End Sub

    Protected Overridable Sub FocusFirstKey()
    End Sub

    Protected Overridable Sub FocusDataFields()
    End Sub

    Protected Overridable Sub CancelEdit()
    End Sub

    Protected Overridable Function GetMyReportDataset() As List(Of DataTable)
        Return Nothing
    End Function

    Protected Overridable Sub TransferIn()
    End Sub

#End Region

End Class
