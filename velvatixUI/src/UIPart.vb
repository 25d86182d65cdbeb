' A base WinForms user control for application screens that forward commands, messages and popups
' to a host they are wired to, and that carry a shared header with navigation buttons. Until
' WireUpTo attaches a host, every SendCmd, SendMsg, Popup and Dialog call does nothing, because
' each one checks the host first. Header buttons, the close button and keys all feed RouteCommand,
' which either closes the part or forwards the command name to the host. Identity, title, image
' and help keys all come from GetIdValue, which subclasses override. On load, button images and
' localization are pulled from the resource proxy, and labels can be wired for double-click
' translation.
Imports velvatix.Helper
Imports ComponentFactory.Krypton.Navigator
Imports ComponentFactory.Krypton.Toolkit

Public Class UIPart
    Inherits System.Windows.Forms.UserControl

    Public _manualRefreshWhenTooMuchData As Boolean = False
    Public _callingArg As velvatixCmdArgs
    Private _host As IPartHost
    Protected _securityKey As String = String.Empty
    ''' <summary>
    ''' KeyDownHandler checks this stage and blocks the navigation keys while it is Amend. UIReset
    ''' puts it back to Ready.
    ''' </summary>
    Protected _uiStage As PartStages = PartStages.Ready
    Private _floating As Boolean = False
    Protected _noActionBar As Boolean             '--02.02.2011, 08.02.2011
    ''' <summary>
    ''' Records whether the label double-click handlers are attached, so that wiring and unwiring
    ''' each take effect only once and a handler is never added twice.
    ''' </summary>
    Private _wiredLocalizator As Boolean

    Public Sub HideActionBar()
        _noActionBar = True
    End Sub

    ''' <summary>
    ''' This default id is shared by every part that does not override it. It feeds Equals,
    ''' GetHashCode, ToString, the title and image resource keys, and help keys such as
    ''' "UIPart.txtName".
    ''' </summary>
    Public Overridable Function GetIdValue() As Object
        Return "UIPart"
    End Function
    Public Overridable Function isPermited() As Boolean
        ' In the designer the permission check is skipped. At runtime the check uses SecurityKey,
        ' which stays empty unless a subclass or caller sets it.
        If Me.DesignMode Then Return True Else Return UsrMan.Permission.isPermited(SecurityKey)
    End Function
    Public Overridable ReadOnly Property SystemCalledOnly() As Boolean
        Get
            Return False
        End Get
    End Property
    Public Overridable Property SecurityKey() As String
        Get
            Return _securityKey
        End Get
        Set(ByVal value As String)
            _securityKey = value
        End Set
    End Property

#Region "Overrided Equals, GetHashCode, ToString defitions"
    ' on 15.01.2011
    Public Overrides Function Equals(ByVal obj As Object) As Boolean
        If Me.DesignMode Then Return MyBase.Equals(obj)
        Dim thisId = Me.GetIdValue
        ' Two parts are equal only when they have the exact same runtime type and matching ids, so
        ' a subclass and its base never compare equal. Because the default id is the constant
        ' "UIPart", two instances of a class that does not override GetIdValue compare equal.
        Return obj IsNot Nothing AndAlso Me.GetType.Equals(obj.GetType) AndAlso thisId IsNot Nothing AndAlso CType(obj, UIPart).GetIdValue.Equals(thisId)
    End Function

    Public Overrides Function GetHashCode() As Integer
        Dim thisId = Me.GetIdValue
        ' The hash uses the same id as Equals, so equal parts hash alike. When the id is Nothing
        ' it falls back to the reference hash.
        Return If(thisId IsNot Nothing, thisId.GetHashCode, MyBase.GetHashCode)
    End Function
    Public Overrides Function ToString() As String
        Dim thisId = Me.GetIdValue
        Return If(thisId IsNot Nothing, thisId.ToString, MyBase.ToString)
    End Function
#End Region

    '--Modified at 06.04.2011
    '--Modified at 12.09.2012
    Public Overridable Sub KeyDownHandler(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        'F1 + key
        Select Case e.KeyCode
            ' F1 asks the host for read help on the focused element, and Ctrl+F1 sends
            ' "HelpWriter" instead. The argument is "<id>.<element>": for example, id "Orders"
            ' with grid column "Qty" focused gives "Orders.Qty".
            Case Keys.F1
                Dim txtSender = TryCast(sender, KryptonTextBox)
                ' F1 raised from a KryptonTextBox, or with no sender, produces no help command
                ' here.
                If sender Is Nothing OrElse txtSender IsNot Nothing Then Return
                Dim sIndex As String = String.Empty

                If Me.ActiveControl IsNot Nothing Then
                    Dim focusedCtl = Me.ActiveControl
                    If TypeOf focusedCtl Is Janus.Windows.GridEX.GridEX Then
                        Dim gx = CType(focusedCtl, Janus.Windows.GridEX.GridEX)
                        Dim currctl = gx.CurrentColumn
                        ' On a grid the current column key is preferred. With no column or an
                        ' empty key, the grid's own name is used.
                        If currctl IsNot Nothing AndAlso Not String.IsNullOrEmpty(currctl.Key) Then
                            sIndex = currctl.Key
                        Else
                            sIndex = gx.Name
                        End If
                    Else
                        'Check if Focused Control has Name property, set to sIndex
                        If String.IsNullOrEmpty(focusedCtl.Name) Then
                            ' An unnamed control falls back to its parent's name. With no parent,
                            ' sIndex stays empty, giving an argument such as "Orders.".
                            If focusedCtl.Parent IsNot Nothing Then
                                sIndex = focusedCtl.Parent.Name
                            End If
                        Else
                            sIndex = focusedCtl.Name
                        End If
                    End If
                End If

                If e.Control Then
                    'Trợ giúp Viết
                    SendCmd("HelpWriter", $"{GetIdValue()}.{sIndex}")
                Else
                    'Trợ giúp đọc 
                    SendCmd("Help", $"{GetIdValue()}.{sIndex}")
                End If
            Case Keys.BrowserBack
                ' Record navigation is suppressed in the Amend stage. Home and End only navigate
                ' when Shift is also held.
                If Me._uiStage <> PartStages.Amend Then Me.RouteCommand("Previous")
            Case Keys.BrowserForward
                If Me._uiStage <> PartStages.Amend Then Me.RouteCommand("Next")
            Case Keys.Home
                If e.Shift AndAlso Me._uiStage <> PartStages.Amend Then Me.RouteCommand("First")
            Case Keys.End
                If e.Shift AndAlso Me._uiStage <> PartStages.Amend Then Me.RouteCommand("Last")
            Case Keys.Escape
                Me.RouteCommand("Escape")
            Case Keys.Enter
                ' Enter moves focus to the next tab-stop control, wrapping at the end, as Tab
                ' would.
                Me.SelectNextControl(Me.ActiveControl, True, True, True, True)
        End Select

    End Sub
    ''' <summary>
    ''' These hooks are empty overridable entry points that subclasses fill in.
    ''' </summary>
    Public Overridable Sub CatMapClicked(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub

    Public Overridable Sub OpenAutoCompleteSource(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub

    '--modified--02.09.2010
    Public Overridable Sub ValidatedHandle(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Validated
    End Sub

    ''' <summary>
    ''' The host is notified while the part is still alive, and then the control disposes itself. A
    ''' second call after disposal skips Dispose.
    ''' </summary>
    Public Overridable Sub Close()
        If _host IsNot Nothing Then
            _host.PartClose(Me)
        End If
        If Me IsNot Nothing AndAlso Not Me.IsDisposed Then Me.Dispose(True)
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        RouteCommand("Exit")
    End Sub

    Private Sub HeaderSpecsButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
        btnFirst.Click, btnLast.Click, btnPrevious.Click, btnNext.Click, btnNavPosition.Click, btnQuery.Click
        ' The command is read by late binding from the sender's UniqueName, and characters from
        ' the fourth onward are kept. For example, "btnNext" gives "Next" and "btnQuery" gives
        ' "Query". A name of three characters or fewer yields an empty command after padding and
        ' trimming.
        Dim cmd As String = CallByName(sender, "UniqueName", CallType.Get).ToString()
        cmd = cmd.PadRight(5)
        cmd = Mid$(cmd, 4).Trim
        RouteCommand(cmd)
    End Sub

    Private Sub btnChoosePart_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnChoosePart.Click
        Floating = Not _floating
    End Sub

    Protected Overridable Sub RouteCommand(ByVal cmd As String)
        Select Case cmd
            ' "cmnSaveLayout" stops here and nothing is sent to the host. "Exit" closes locally,
            ' and every other name goes to the host as a shortcut with no arguments.
            Case "cmnSaveLayout"
            Case "Exit"
                Me.Close()
            Case Else
                Me.SendCmd(cmd)
        End Select
    End Sub
    Public Sub LaunchPartCommand(ByVal pCmd As String)
        If String.IsNullOrEmpty(pCmd) Then Return
        ' The permission key joins SecurityKey and the command, for example "Orders.Delete". When
        ' permission is denied, a localized message shows both the command and the key.
        If UsrMan.Permission.isPermited($"{SecurityKey}.{pCmd}") Then
            RouteCommand(pCmd)
            Return
        End If
        SendMsg(SatResourceProxy.ResStr("Can not perform '{0}' on type {1}"), pCmd, SecurityKey)
    End Sub

    Public Sub SendMsg(ByVal txt As String)
        If (_host IsNot Nothing) Then _host.DisplayMsg(txt)
    End Sub
    '--modified on 21.02.2011
    Public Sub SendMsg(ByVal ex As Exception)
        If (_host IsNot Nothing) Then _host.DisplayException(ex)
    End Sub
    '--modified on 27.12.2014
    Public Sub SendMsg(ByVal format As String, ByVal ParamArray params As Object())
        If (_host IsNot Nothing) Then _host.DisplayMsg(format, params)
    End Sub

    Protected Sub WaitMsg(ByVal txt As String)
        SendMsg(txt)
    End Sub

    Public Sub SendCmd(ByVal Args As velvatixCmdArgs)
        ' Args must not be Nothing, because its ShortCut is read to pick the command.
        If (_host IsNot Nothing) Then _host.LaunchCmd(Args.ShortCut, Args, Nothing)
    End Sub

    Public Sub SendCmd(ByVal CmdShortCut As String)
        If (_host IsNot Nothing) Then _host.LaunchCmd(CmdShortCut, Nothing, Nothing)
    End Sub

    Public Sub SendCmd(ByVal CmdShortCut As String, ByVal ID As String)
        ' The ID is wrapped in new args whose shortcut repeats the command name.
        If (_host IsNot Nothing) Then _host.LaunchCmd(CmdShortCut, New velvatixCmdArgs(CmdShortCut, ID), Nothing)
    End Sub

    ''' <summary>
    ''' An integer ID is converted to text and routed through the string overload.
    ''' </summary>
    Protected Sub SendCmd(ByVal CmdShortCut As String, ByVal ID As Integer) ' as Overload
        SendCmd(CmdShortCut, ID.ToString)
    End Sub

    Protected Sub SendCmd(ByVal CmdShortCut As String, ByVal BO As Object)
        If (_host IsNot Nothing) Then _host.LaunchCmd(CmdShortCut, New velvatixCmdArgs(CmdShortCut, BO), Nothing)
    End Sub

    Protected Sub Popup(ByVal CmdShortCut As String, ByVal BO As Object, Optional ByVal FormClosingHandler As FormClosingEventHandler = Nothing)
        ' Setting _window to 1 marks a popup, Dialog uses 2, and plain SendCmd leaves the default.
        ' The closing handler, such as RefreshUICallBack, is passed to the host along with the
        ' args.
        If (_host IsNot Nothing) Then _host.LaunchCmd(CmdShortCut, New velvatixCmdArgs(CmdShortCut, BO) With {._window = 1}, FormClosingHandler)
    End Sub

    Protected Sub Popup(ByVal Args As velvatixCmdArgs, Optional ByVal FormClosingHandler As FormClosingEventHandler = Nothing)
        If (_host IsNot Nothing) Then
            ' The caller's own args object is changed in place, so its _window value stays 1 after
            ' the call.
            Args._window = 1
            _host.LaunchCmd(Args.ShortCut, Args, FormClosingHandler)
        End If
    End Sub

    Protected Sub Dialog(ByVal CmdShortCut As String, ByVal BO As Object, Optional ByVal FormClosingHandler As FormClosingEventHandler = Nothing)
        If (_host IsNot Nothing) Then _host.LaunchCmd(CmdShortCut, New velvatixCmdArgs(CmdShortCut, BO) With {._window = 2}, FormClosingHandler)

    End Sub

    Protected Sub Dialog(ByVal Args As velvatixCmdArgs, Optional ByVal FormClosingHandler As FormClosingEventHandler = Nothing)
        If (_host IsNot Nothing) Then
            Args._window = 2
            _host.LaunchCmd(Args.ShortCut, Args, FormClosingHandler)
        End If
    End Sub

    Public Sub SendCmd(ByVal cmdArg As velvatixCmdArgs, ByVal FormClosingHandler As FormClosingEventHandler)
        If (_host IsNot Nothing) Then _host.LaunchCmd(cmdArg.ShortCut, cmdArg, FormClosingHandler)
    End Sub

    Protected Function MyHost() As IPartHost
        Return _host
    End Function

    '--on 14.01.2013
    Protected Overridable Sub RefreshUICallBack(ByVal Sender As Object, ByVal e As FormClosingEventArgs)
        ' This is meant as a FormClosing callback. It refreshes the part only when the closing
        ' form's DialogResult is OK and ignores any sender that is not a Form.
        If Sender Is Nothing OrElse Not TypeOf Sender Is Form Then Return
        If CType(Sender, Form).DialogResult = Windows.Forms.DialogResult.OK Then Me.RefreshUIPart()
    End Sub

    Public Property Floating() As Boolean
        Get
            Return _floating
        End Get
        Set(ByVal value As Boolean)
            ' Setting the same value returns early, so the host is not asked to rehost the part
            ' again.
            If _floating = value Then Return
            _floating = value
            btnChoosePart.Visible = Not _floating
            ' The choose-part button is hidden while the part floats, and the part itself is sent
            ' with "ChangePartHosting" so the host can move it.
            SendCmd("ChangePartHosting", Me)
        End Set
    End Property

    Public Sub WireUpTo(ByVal host As IPartHost)
        ' Passing Nothing is ignored, so WireUpTo cannot detach a host; UnWire does that.
        If host Is Nothing Then Return
        _host = host
    End Sub

    Public Sub UnWire()
        _host = Nothing
    End Sub

    ''' <summary>
    ''' The base refresh only resets the stage to Ready, and subclasses extend it to reload their
    ''' data.
    ''' </summary>
    Public Overridable Sub RefreshUIPart()
        UIReset()
    End Sub


    Private Sub Part_MouseDoubleClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Part.MouseDoubleClick
        ' Only a right-button double-click on the header sends "ChangeNavigatorStyle".
        If e.Button = Windows.Forms.MouseButtons.Right Then
            SendCmd("ChangeNavigatorStyle")
        End If
    End Sub

    Protected Overridable Sub UIReset()
        _uiStage = PartStages.Ready
    End Sub

    Private Sub UIPart_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        ' In the designer no images, visibility changes or localization are applied.
        If Me.DesignMode Then Return

        btnFirst.Image = SatResourceProxy.ResImg("btnFirst", Nothing)
        btnLast.Image = SatResourceProxy.ResImg("btnLast", Nothing)
        btnNext.Image = SatResourceProxy.ResImg("btnNext", Nothing)
        btnPrevious.Image = SatResourceProxy.ResImg("btnPrevious", Nothing)
        btnQuery.Image = SatResourceProxy.ResImg("btnSearch", Nothing)
        btnChoosePart.Visible = Not _floating
        ' The position button is hidden on every load, whatever the designer set.
        btnNavPosition.Visible = False '--modified on 28.01.2011
        ' Localization and header setup run only when ImeMode is not Off. Setting a part's ImeMode
        ' to Off skips both.
        If Me.ImeMode <> System.Windows.Forms.ImeMode.Off Then Me.LocalizeUIPart()

        Part.AllowButtonSpecToolTips = True
    End Sub

    Public Overridable Sub LocalizeUIPart()
        ' Controls are localized first, and then the header is filled from PartTitle, Image and
        ' ExtendedDescriptn, which subclasses may override.
        Localization.LocalizeUIPart(Me)
        MakeUpHeaders()
    End Sub
    Public Overridable Sub MakeUpHeaders()
        If Me.DesignMode Then Return
        Part.ValuesPrimary.Heading = Me.PartTitle
        Part.ValuesPrimary.Image = Me.Image
        Part.ValuesPrimary.Description = Me.ExtendedDescriptn
    End Sub

    Public Overridable ReadOnly Property PartTitle() As String
        Get
            ' At runtime the title is the resource string keyed by the id, while the designer
            ' shows a fixed placeholder.
            Return If(Me.DesignMode, "PartTitle", SatResourceProxy.ResStr(Me.GetIdValue.ToString))
        End Get
    End Property
    ' on 05.03.2012
    Public Overridable ReadOnly Property ExtendedDescriptn() As String
        Get
            ' This is empty at runtime unless a subclass overrides it.
            Return If(Me.DesignMode, "ExtendedDescriptn", String.Empty)
        End Get
    End Property
    'on 10.12.2013
    Public Overridable ReadOnly Property Image() As System.Drawing.Image
        Get
            ' The header image is the resource image keyed by the id.
            Return If(Me.DesignMode, Nothing, SatResourceProxy.ResImg(Me.GetIdValue.ToString, Nothing))
        End Get
    End Property
    'on 18.12.2014
    Public Sub WireLabelLocalizator()
        If _wiredLocalizator Then Return
        ' Labels are collected when this is called, so a label added later gets no handler.
        Dim labels = MyKryptonLabels(Me)
        For Each l In labels
            AddHandler l.MouseDoubleClick, AddressOf Label_MouseDoubleClick
        Next
        _wiredLocalizator = True
    End Sub

    Public Sub UnWireLabelLocalizator()
        If Not _wiredLocalizator Then Return
        Dim labels = MyKryptonLabels(Me)
        For Each l In labels
            RemoveHandler l.MouseDoubleClick, AddressOf Label_MouseDoubleClick
        Next
        _wiredLocalizator = False
    End Sub

    Private Sub Label_MouseDoubleClick(ByVal sender As Object, ByVal e As MouseEventArgs)
        Dim lbl = CType(sender, KryptonLabel)
        Dim lblText As String = lbl.Text
        ' The key is the label name with its control suffix removed, prefixed by the id, for
        ' example "Orders.<key>". The label text changes only when TranslateText returns True and
        ' has filled in the ByRef text.
        Dim key = lbl.Name.RemoveSuffixOfControl
        If TranslateText($"{GetIdValue().ToString}.{key}", lblText) Then
            lbl.Text = lblText
        End If
    End Sub

    ''' <summary>
    ''' The base version logs the part id and returns the default False, so labels stay unchanged
    ''' until a subclass overrides it.
    ''' </summary>
    Protected Overridable Function TranslateText(ByVal original As String, ByRef translated As String) As Boolean
        TextLogger.Log("not implement TranslateText at form {0}", GetIdValue.ToString)
    End Function

#Region "Scan Controls"
    Friend Function MyKryptonLabels(ByVal pControl As Control) As List(Of KryptonLabel)
        Dim list As New List(Of KryptonLabel)
        Scan(pControl, list)
        Return list
    End Function

    ''' <summary>
    ''' Collects labels depth-first. A KryptonLabel is added and not descended into. The listed
    ''' input, grid, check box, combo and header types are treated as leaves, so any labels inside
    ''' them are skipped. Every other control is searched recursively.
    ''' </summary>
    Private Sub Scan(ByVal ctr As Control, ByRef list As List(Of KryptonLabel))
        If ctr Is Nothing Then Return
        If TypeOf ctr Is KryptonLabel Then
            list.Add(CType(ctr, KryptonLabel))
        Else
            'to filt childs
            Select Case True
                Case (TypeOf ctr Is KryptonLabel OrElse TypeOf ctr Is KryptonTextBox OrElse TypeOf ctr Is Label),
                         TypeOf ctr Is KryptonListBox,
                         TypeOf ctr Is Janus.Windows.GridEX.GridEX,
                         TypeOf ctr Is KryptonDataGridView,
                         TypeOf ctr Is KryptonCheckBox OrElse TypeOf ctr Is CheckBox,
                         TypeOf ctr Is KryptonHeader, TypeOf ctr Is KryptonComboBox OrElse TypeOf ctr Is CheckBox
                    Return
                Case Else
                    If ctr.Controls IsNot Nothing Then
                        For Each ctrChild In ctr.Controls
                            Scan(CType(ctrChild, Control), list)
                        Next
                    End If
            End Select
        End If
    End Sub
#End Region


#Region "Navigator"
    Protected Shared Sub SetNavBehaviours(ByVal nav As KryptonNavigator)
        ' Applies a shared look: a check-button bar at the bottom, items of equal size, no
        ' navigation or close buttons, and no tab focus on the bar.
        nav.NavigatorMode = NavigatorMode.BarCheckButtonGroupInside
        nav.Bar.BarOrientation = VisualOrientation.Bottom
        nav.Bar.ItemSizing = BarItemSizing.SameWidthAndHeight
        nav.Button.ButtonDisplayLogic = ButtonDisplayLogic.None
        nav.Button.CloseButtonAction = CloseButtonAction.None
        nav.Button.CloseButtonDisplay = ButtonDisplay.Hide
        nav.Group.GroupBorderStyle = ComponentFactory.Krypton.Toolkit.PaletteBorderStyle.HeaderForm
        nav.AllowTabFocus = False
        ' Only pages already in the navigator get AutoScroll.
        For Each pg As KryptonPage In nav.Pages
            pg.AutoScroll = True
        Next

    End Sub

    '2011.02.09
    Protected Shared Sub ShowPageContainsControl(ByVal ctr As Control)
        If ctr Is Nothing Then Return

        ' Walks up through the parents until it reaches a KryptonPage, then selects that page in
        ' its grandparent, which is cast to KryptonNavigator. The cast throws if the grandparent
        ' is some other type. A control on no page reaches a Nothing parent and returns.
        If TypeOf ctr Is KryptonPage AndAlso ctr.Parent IsNot Nothing AndAlso ctr.Parent.Parent IsNot Nothing Then
            Dim nav = CType(ctr.Parent.Parent, KryptonNavigator)
            nav.SelectedPage = CType(ctr, KryptonPage)
        Else
            ShowPageContainsControl(ctr.Parent)
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Each field caches one status image. It is loaded on first request and then reused for every
    ''' later call.
    ''' </summary>
    Private img1 As System.Drawing.Image = Nothing
    Private img2 As System.Drawing.Image = Nothing
    Private img3 As System.Drawing.Image = Nothing
    Private img4 As System.Drawing.Image = Nothing
    Private img5 As System.Drawing.Image = Nothing
    Private img6 As System.Drawing.Image = Nothing
    Private img7 As System.Drawing.Image = Nothing
    Private img8 As System.Drawing.Image = Nothing
    Private img9 As System.Drawing.Image = Nothing
    Protected Overridable Function GetImage_ByStatus(ByVal pStatus As String) As System.Drawing.Image
        ' Several status names share one image: for example, "Sent" and "Blue" both give miniBlue.
        ' Any unlisted status, including Nothing, falls through to miniWhite.
        Select Case pStatus
            Case "Sent", "Blue"
                If img1 Is Nothing Then img1 = SatResourceProxy.ResImg("miniBlue", Nothing)
                Return img1
            Case "Green"
                If img2 Is Nothing Then img2 = SatResourceProxy.ResImg("miniGreen", Nothing)
                Return img2
            Case "Red"
                If img3 Is Nothing Then img3 = SatResourceProxy.ResImg("miniRed", Nothing)
                Return img3
            Case "Pending", "Yellow"
                If img4 Is Nothing Then img4 = SatResourceProxy.ResImg("miniYellow", Nothing)
                Return img4
            Case "NoFlag"
                If img5 Is Nothing Then img5 = SatResourceProxy.ResImg("miniNoFlag", Nothing)
                Return img5
            Case "Done", "Finish", "Approved", "Release", "Released"
                If img6 Is Nothing Then img6 = SatResourceProxy.ResImg("miniDone", Nothing)
                Return img6
            Case "Stop", "Cancel", "Reject"
                If img7 Is Nothing Then img7 = SatResourceProxy.ResImg("miniCancel", Nothing)
                Return img7
            Case "Important", "Warning"
                If img8 Is Nothing Then img8 = SatResourceProxy.ResImg("miniImportant", Nothing)
                Return img8
            Case Else
                If img9 Is Nothing Then img9 = SatResourceProxy.ResImg("miniWhite", Nothing)
                Return img9
        End Select
    End Function
End Class
