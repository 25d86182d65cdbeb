Imports velvatix.Helper
Imports velvatix.UI

''' <summary>
''' The parts host: the menu tree on the left, the docked parts in tabs on the right, messages in
''' the status bar. Parts reach it through IPartHost.
''' </summary>
Public Class MainWindow
    Inherits Form
    Implements IPartHost

    ''' <summary>
    ''' Friend so that tests can select nodes and raise key events; a node's Name is the command
    ''' shortcut LaunchNode passes on, and its Tag the class name CreateOf instantiates.
    ''' </summary>
    Friend ReadOnly Menu As New TreeView With {.Dock = DockStyle.Fill, .ShowNodeToolTips = True, .Name = "Menu"}
    Friend ReadOnly Parts As New TabControl With {.Dock = DockStyle.Fill, .Name = "Parts"}
    Friend ReadOnly Status As New ToolStripStatusLabel With {.Spring = True, .TextAlign = ContentAlignment.MiddleLeft}
    ''' <summary>
    ''' Every part this host shows, docked, floating or as a dialog; OpenPartEqualTo searches it so
    ''' that a command opens an equal part only once, and PartClose and the window FormClosed
    ''' handler remove entries.
    ''' </summary>
    Private ReadOnly _open As New List(Of UIPart)

    Public Sub New(ByVal menuXml As String)
        Text = "velvatix"
        Size = New Size(1024, 700)
        StartPosition = FormStartPosition.CenterScreen
        Dim split As New SplitContainer With {.Dock = DockStyle.Fill}
        split.Panel1.Controls.Add(Menu)
        split.Panel2.Controls.Add(Parts)
        Dim strip As New StatusStrip
        strip.Items.Add(Status)
        Controls.AddRange(New Control() {split, strip})
        split.SplitterDistance = 220
        ' The Name and Tag this loader gives each node are what LaunchCmd later resolves through
        ' CreateOf.
        Tree.LoadTreeXMLText(Menu, menuXml)
        ' Double-click and Enter both launch through LaunchNode, which ignores nodes with an empty
        ' Name.
        AddHandler Menu.NodeMouseDoubleClick, Sub(s, e) LaunchNode(e.Node)
        AddHandler Menu.KeyDown, Sub(s, e) If e.KeyCode = Keys.Enter AndAlso Menu.SelectedNode IsNot Nothing Then LaunchNode(Menu.SelectedNode)
    End Sub

    Private Sub LaunchNode(ByVal node As TreeNode)
        If Not String.IsNullOrEmpty(node.Name) Then LaunchCmd(node.Name, Nothing)
    End Sub

    ''' <summary>
    ''' The parts that are open, docked or floating.
    ''' </summary>
    Friend ReadOnly Property OpenParts() As IList(Of UIPart)
        Get
            ' Callers get a read-only view over the live list, so it reflects later opens and
            ' closes but cannot be changed through it.
            Return _open.AsReadOnly
        End Get
    End Property

    Public Sub LaunchCmd(ByVal cmdShortCut As String, ByVal cmdArgs As velvatixCmdArgs, Optional ByVal FormClosingHandler As FormClosingEventHandler = Nothing) Implements IPartHost.LaunchCmd
        Try
            ' This command is handled before any menu lookup; the ?. keeps a Nothing cmdArgs from
            ' throwing, and TypeOf on Nothing is False.
            If cmdShortCut = "ChangePartHosting" AndAlso TypeOf cmdArgs?.BO Is UIPart Then
                ChangePartHosting(DirectCast(cmdArgs.BO, UIPart))
                Return
            End If
            Dim target As Object = CreateOf(cmdShortCut, cmdArgs)
            If target Is Nothing Then
                DisplayMsg(SatResourceProxy.ResStr("The command '{0}' is not available"), cmdShortCut)
                Return
            End If
            If TypeOf target Is UIPart Then
                Dim part As UIPart = DirectCast(target, UIPart)
                ' A refused part was created but will never be hosted, so it is disposed here.
                If Not part.isPermited() Then
                    DisplayMsg(SatResourceProxy.ResStr("You may not use {0}"), part.PartTitle)
                    part.Dispose()
                    Return
                End If
                ' The calling argument is set before the search for an equal open part, as
                ' FindPart also does, so the comparison sees the part as it would be opened.
                part._callingArg = cmdArgs
                Dim open As UIPart = OpenPartEqualTo(part)
                ' A second launch of an equal part only brings the open one forward and disposes
                ' the fresh instance, so launching PART twice leaves a single open part.
                If open IsNot Nothing Then
                    part.Dispose()
                    ShowPart(open)
                    Return
                End If
                ' WireUpTo gives the part this host before it is placed; _window then picks the
                ' placement: 1 a floating window, 2 a modal dialog, anything else or no arguments
                ' a tab.
                part.WireUpTo(Me)
                Select Case If(cmdArgs Is Nothing, 0, cmdArgs._window)
                    Case 1 : Float(part, FormClosingHandler)
                    Case 2 : ShowAsDialog(part, FormClosingHandler)
                    Case Else : Dock(part)
                End Select
            ElseIf TypeOf target Is Form Then
                ' A plain form is shown modally and disposed by the Using; the status bar then
                ' shows its caption and result, e.g. "About: Cancel" when the box is closed.
                Using dialog As Form = DirectCast(target, Form)
                    If FormClosingHandler IsNot Nothing Then AddHandler dialog.FormClosing, FormClosingHandler
                    Status.Text = String.Format("{0}: {1}", dialog.Text, dialog.ShowDialog(Me))
                End Using
            End If
        Catch ex As Exception
            ' Any failure while creating or placing is logged and shown instead of leaving the
            ' menu's event handler.
            DisplayException(ex)
        End Try
    End Sub

    ''' <summary>
    ''' An instance of the class that the menu node of the shortcut names, or Nothing.
    ''' </summary>
    Private Function CreateOf(ByVal cmdShortCut As String, ByVal cmdArgs As velvatixCmdArgs) As Object
        ' Find searches every level by node Name; with duplicates only the first match is used.
        Dim nodes As TreeNode() = Menu.Nodes.Find(cmdShortCut, True)
        If nodes.Length = 0 OrElse String.IsNullOrEmpty(CStr(nodes(0).Tag)) Then Return Nothing
        Dim className As String = CStr(nodes(0).Tag)
        ' The parts' assemblies beside the program are loaded first, as no code may have touched them yet.
        For Each file As String In IO.Directory.GetFiles(AppDomain.CurrentDomain.BaseDirectory, "velvatix*.dll")
            ' This runs on every lookup, before the class name is searched across all loaded
            ' assemblies.
            Reflection.Assembly.LoadFrom(file)
        Next
        ' The first loaded assembly that defines the full class name wins; a name found in none
        ' gives Nothing and the "not available" message.
        Dim t As Type = AppDomain.CurrentDomain.GetAssemblies.Select(Function(a) a.GetType(className)).FirstOrDefault(Function(x) x IsNot Nothing)
        If t Is Nothing Then Return Nothing
        ' A class that takes the command's arguments gets them in its constructor.
        If t.GetConstructor({GetType(velvatixCmdArgs)}) IsNot Nothing Then Return Activator.CreateInstance(t, New Object() {cmdArgs})
        ' A class that takes the object it works on gets the command's object, Nothing from the menu.
        Dim withObject As Reflection.ConstructorInfo = t.GetConstructors.FirstOrDefault(Function(c) c.GetParameters.Length = 1)
        ' GetConstructors returns only public constructors here; cmdArgs.BO is passed, or Nothing
        ' when launched from the menu without arguments.
        If withObject IsNot Nothing Then Return withObject.Invoke(New Object() {If(cmdArgs Is Nothing, Nothing, cmdArgs.BO)})
        ' The True argument lets a non-public parameterless constructor be used as well.
        Return Activator.CreateInstance(t, True)
    End Function

    Private Sub Dock(ByVal part As UIPart)
        ' The tab is titled with PartTitle, which is what the menu test reads from the selected
        ' tab.
        Dim page As New TabPage(part.PartTitle)
        part.Dock = DockStyle.Fill
        page.Controls.Add(part)
        Parts.TabPages.Add(page)
        _open.Add(part)
        Parts.SelectedTab = page
    End Sub

    Private Sub Float(ByVal part As UIPart, ByVal closing As FormClosingEventHandler)
        Dim window As Form = PartWindow(part, closing)
        _open.Add(part)
        window.Show(Me)
        ' Floating is set only after the part already sits in its shown window.
        part.Floating = True
    End Sub

    Private Sub ShowAsDialog(ByVal part As UIPart, ByVal closing As FormClosingEventHandler)
        Using window As Form = PartWindow(part, closing)
            _open.Add(part)
            ' ShowDialog blocks until the window closes; the Remove after the Using covers a part
            ' taken out of the window before it closed, which the FormClosed handler skips.
            window.ShowDialog(Me)
        End Using
        _open.Remove(part)
    End Sub

    Private Function PartWindow(ByVal part As UIPart, ByVal closing As FormClosingEventHandler) As Form
        Dim window As New Form With {.Text = part.PartTitle, .Size = New Size(800, 600), .StartPosition = FormStartPosition.CenterParent}
        part.Dock = DockStyle.Fill
        window.Controls.Add(part)
        If closing IsNot Nothing Then AddHandler window.FormClosing, closing
        ' The window drops the part from the list only if it still holds it, so after
        ' ChangePartHosting or PartClose has moved the part out, closing the window leaves a
        ' redocked part listed.
        AddHandler window.FormClosed, Sub() If part.Parent Is window Then _open.Remove(part)
        Return window
    End Function

    ''' <summary>
    ''' Moves a part that has turned floating from its tab into a window of its own, and one that
    ''' has turned docked back into a tab.
    ''' </summary>
    Private Sub ChangePartHosting(ByVal part As UIPart)
        ' The container tells where the part is now: a TabPage when docked, otherwise its own
        ' window found by FindForm.
        Dim page As TabPage = TryCast(part.Parent, TabPage)
        If part.Floating AndAlso page IsNot Nothing Then
            page.Controls.Remove(part)
            Parts.TabPages.Remove(page)
            page.Dispose()
            ' The part stays in the open list across the move; the new window's FormClosed handler
            ' removes it later.
            PartWindow(part, Nothing).Show(Me)
        ElseIf Not part.Floating AndAlso page Is Nothing AndAlso part.FindForm IsNot Nothing Then
            Dim window As Form = part.FindForm
            window.Controls.Remove(part)
            ' Removing the part before Close keeps it from being disposed with the window; it
            ' leaves the list here and is added again by Dock.
            window.Close()
            _open.Remove(part)
            Dock(part)
        End If
    End Sub

    Private Sub ShowPart(ByVal part As UIPart)
        Dim page As TabPage = TryCast(part.Parent, TabPage)
        ' Docked parts get their tab selected; floating ones have their window activated.
        If page IsNot Nothing Then Parts.SelectedTab = page Else part.FindForm?.Activate()
    End Sub

    Public Sub DisplayMsg(ByVal msg As String, ByVal ParamArray params() As Object) Implements IPartHost.DisplayMsg
        ' Without parameters the message is used as is, so braces in it are not read as format
        ' items; ("Saved {0}", "DOC1") gives "Saved DOC1".
        Dim text As String = If(params Is Nothing OrElse params.Length = 0, msg, String.Format(msg, params))
        Status.Text = text
        ' The status bar is set before the modal box shows, so it already holds the text while the
        ' box is open.
        MessageBox.Show(Me, text, Me.Text)
    End Sub

    Public Sub DisplayException(ByVal ex As Exception) Implements IPartHost.DisplayException
        ' The exception is logged before it is shown.
        TextLogger.Log(ex)
        Status.Text = ex.Message
        MessageBox.Show(Me, ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Sub

    Public Sub PartClose(ByVal part As UIPart) Implements IPartHost.PartClose
        ' The part leaves the list first, whatever hosts it.
        _open.Remove(part)
        Dim page As TabPage = TryCast(part.Parent, TabPage)
        If page IsNot Nothing Then
            ' Mono's TabControl fails when the page that has the focus goes: the menu takes it first.
            If page.ContainsFocus Then Menu.Focus()
            Parts.TabPages.Remove(page)
        ElseIf part.FindForm IsNot Nothing AndAlso part.FindForm IsNot Me Then
            Dim window As Form = part.FindForm
            window.Controls.Remove(part)
            window.Close()
        End If
    End Sub

    Public Function FindPart(ByVal FunctionName As String, ByVal CmdArgs As velvatixCmdArgs) As UIPart Implements IPartHost.FindPart
        ' A throwaway instance is built through the same lookup as LaunchCmd just to test
        ' equality; once created it is disposed, and the equal open part or Nothing is returned.
        Dim candidate As UIPart = TryCast(CreateOf(FunctionName, CmdArgs), UIPart)
        If candidate Is Nothing Then Return Nothing
        candidate._callingArg = CmdArgs
        Dim open As UIPart = OpenPartEqualTo(candidate)
        candidate.Dispose()
        Return open
    End Function

    ''' <summary>
    ''' The open part that equals the one asked for, or Nothing.
    ''' </summary>
    Private Function OpenPartEqualTo(ByVal part As UIPart) As UIPart
        ' Equality is UIPart.Equals; the first match in opening order is returned.
        Return _open.FirstOrDefault(Function(p) p.Equals(part))
    End Function

End Class
