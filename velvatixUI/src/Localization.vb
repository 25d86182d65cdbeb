' Assigns display texts, images and icons to WinForms, Krypton and Janus GridEX controls, using
' control names, column keys and data property names as keys into ResStr, ResImg and ResIco.
' Localize(Control) is the entry point: it dispatches on control type, hands tool strips and grids
' to specialised routines, and recurses into the child controls of containers. Names are usually
' cut down by RemovePrefix first, so that btnSave and lbSave share the key Save. For grids and
' UIPart labels, entries in SatResourceProxy.UserVocabulary take precedence over resource strings,
' and DebugMode replaces GridEX captions with the raw column keys.
Imports System.Text.RegularExpressions
Imports velvatix.Helper
Imports Janus.Windows.GridEX
Imports ComponentFactory.Krypton.Toolkit

Public Module Localization

    ''' <summary>
    ''' The anchored alternatives strip only a leading type prefix, while the Label and KryptonLabel
    ''' alternatives also remove designer-style suffixes; matching is case-sensitive and ^mnu is
    ''' tried before ^mn.
    ''' </summary>
    Private Const PrefixPattern As String = "^bts|^btn|^lb|^txt|^lnk|^mnu|^mn|^rad|^tab|^mod|^cmd_|^act_|Label[0-9]*$|KryptonLabel[0-9]*"

    Private Function RemovePrefix(name As String) As String
        ' Regex.Replace removes every match, so btnSaveLabel2 loses both btn and Label2 and
        ' becomes Save.
        Return Regex.Replace(name, PrefixPattern, String.Empty)
    End Function

    ''' <summary>
    ''' Sets the Captions of all ToolStripItems added to a MenuStrip
    ''' </summary>
    Public Sub LocalizeMenuStrip(strip As MenuStrip)
        For Each itm As ToolStripItem In strip.Items
            LocalizeMenuItem(itm)
        Next
    End Sub

    ''' <summary>
    ''' Sets the Captions of all ToolStripItems added to this ContextMenuStrip
    ''' </summary>
    Public Sub LocalizeMenuStrip(strip As ContextMenuStrip)
        For Each itm As ToolStripItem In strip.Items
            LocalizeMenuItem(itm)
        Next
    End Sub

    ''' <summary>
    ''' Menu items use the full item name as text key, unlike tool strip items, which pass the name
    ''' through RemovePrefix first.
    ''' </summary>
    Private Sub LocalizeMenuItem(itm As ToolStripItem)
        ' An item marked with AccessibleRole.None is skipped together with all its drop-down
        ' children, because the recursion below is never reached.
        If itm.AccessibleRole = AccessibleRole.None Then Exit Sub
        If TypeOf itm Is ToolStripButton Or TypeOf itm Is ToolStripMenuItem Then
            itm.Text = ResStr(itm.Name)
            ' Only items that already show an image get a resource image; a Tag on the item names
            ' the image key instead of the stripped item name.
            If itm.Image IsNot Nothing Then
                If itm.Tag IsNot Nothing Then
                    itm.Image = ResImg(itm.Tag.ToString, Nothing)
                Else
                    itm.Image = ResImg(RemovePrefix(itm.Name), Nothing)
                End If
            End If
        End If
        ' Recursion reaches nested submenus to any depth; items other than buttons and menu items
        ' pass through unchanged.
        If TypeOf itm Is ToolStripMenuItem Then
            If DirectCast(itm, ToolStripMenuItem).DropDownItems IsNot Nothing Then
                For Each subItem As ToolStripItem In DirectCast(itm, ToolStripMenuItem).DropDownItems
                    LocalizeMenuItem(subItem)
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Sets the Captions of all ToolStripItems added to the ToolStrip
    ''' </summary>
    Public Sub LocalizeToolStrip(strip As ToolStrip)
        Dim IconOnly As Boolean = False
        ' The Tag value IconOnly switches every item of the strip, separators included, to
        ' image-only display after its text has been set.
        If strip.Tag IsNot Nothing AndAlso strip.Tag = "IconOnly" Then
            IconOnly = True
        End If
        For Each itm As ToolStripItem In strip.Items
            LocalizeToolItem(itm)
            If IconOnly Then
                itm.DisplayStyle = ToolStripItemDisplayStyle.Image
            End If
        Next
    End Sub
    ''' <summary>
    ''' Tool strip items differ from menu items: the name is stripped before lookup, every button or
    ''' menu item gets an image whether or not it had one, and a cmd_ or act_ prefix selects a
    ''' generic image passed as the second argument of ResImg.
    ''' </summary>
    Private Sub LocalizeToolItem(itm As ToolStripItem)
        If itm Is Nothing Then Exit Sub
        If TypeOf itm Is ToolStripButton Or TypeOf itm Is ToolStripMenuItem Then
            ' The leading ampersand makes the first character of the caption the item's access
            ' key, so a resource text Save is shown with S underlined.
            itm.Text = "&" + ResStr(RemovePrefix(itm.Name))
            ' The inner ResImg call for the generic Command or Action image is evaluated before
            ' the specific lookup, and RemovePrefix drops cmd_, so cmd_Print is looked up as
            ' Print.
            If itm.Name.MatchesRegExp("^cmd_", True) Then
                itm.Image = ResImg(RemovePrefix(itm.Name), ResImg("Command", Nothing))
            ElseIf itm.Name.MatchesRegExp("^act_", True) Then
                itm.Image = ResImg(RemovePrefix(itm.Name), ResImg("Action", Nothing))
            Else
                itm.Image = ResImg(RemovePrefix(itm.Name), Nothing)
            End If
        End If
        'we only have common DropDownButtons with the Command and Action-sub-types. No other types are supported by the localization-function.
        If TypeOf itm Is ToolStripDropDownButton Then
            If itm.Name.MatchesRegExp("^cmd_", True) Then
                itm.Image = ResImg(RemovePrefix(itm.Name), ResImg("Command", Nothing))
            ElseIf itm.Name.MatchesRegExp("^act_", True) Then
                itm.Image = ResImg(RemovePrefix(itm.Name), ResImg("Action", Nothing))
            Else
                itm.Image = ResImg(RemovePrefix(itm.Name), Nothing)
            End If
            ' Drop-down buttons only receive an image here, not a text; their drop-down items go
            ' through the same rules, so nested buttons and menu items get ampersand captions.
            If CType(itm, ToolStripDropDownButton).DropDownItems.Count > 0 Then
                For Each subItem As ToolStripItem In DirectCast(itm, ToolStripDropDownButton).DropDownItems
                    LocalizeToolItem(subItem)
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Sets the Captions of all Columns added to the GridEx
    ''' </summary>
    ''' <param name="GridEx1">The GridEx</param>
    Private Sub LocalizeGridEx(ByRef GridEx1 As GridEX)
        ' Column captions come from the stripped column key, except for analysis-code columns,
        ' whose captions are left as they are.
        If GridEx1.RootTable Is Nothing Then Exit Sub
        Dim AnalCap As String = String.Empty
        For Each c As GridEXColumn In GridEx1.RootTable.Columns
            ' Example: ANAL_A1 yields A1 and ABC/B2/x yields B2, so these captions stay untouched;
            ' keys starting with Nc or NC and ending in a digit match whole; a key such as
            ' txtAmount yields an empty match and gets ResStr("Amount").
            AnalCap = Regex.Match(c.Key, "(?<=ANAL_)[A-Z][0-9]$|(?<=ANAL)[A-Z][0-9]$|(?<=Anal)[A-Z][0-9]$|(?<=[\\\/])[A-Z][0-9](?=[\\\/]+)|(?<=[\\\/])[A-Z][0-9]$|^Nc.+[0-9]$|^NC.+[0-9]$|(?<=AnalDesc)[A-Z][0-9]$").ToString
            If String.IsNullOrEmpty(AnalCap) Then
                c.Caption = ResStr(RemovePrefix(c.Key))
            End If
        Next

        ' Each built-in grid text is fed back through ResStr with its current text as key, so the
        ' grid's own messages are translated in place.
        Dim Vals As Array = [Enum].GetValues(GetType(GridEXBuiltInText))
        For Each e As Integer In Vals
            GridEx1.BuiltInTexts.Item(e) = ResStr(GridEx1.BuiltInTexts.Item(e))
        Next
    End Sub

    ''' <summary>
    ''' Sets the Captions of all Columns added to the GridEx
    ''' </summary>
    ''' <param name="GridEx1">The GridEx</param>
    Public Sub Localize(ByRef GridEx1 As GridEX, PartName As String)
        ' Unlike the overload reached through Localize(Control), this one consults the user
        ' vocabulary first and qualifies vocabulary keys with PartName.
        If GridEx1.RootTable Is Nothing Then Exit Sub
        Dim AnalCap As String = String.Empty
        Dim FldName As String = String.Empty
        Dim SearchKey As String
        For Each c As GridEXColumn In GridEx1.RootTable.Columns
            ' In DebugMode every caption shows its raw key, and neither vocabulary nor resources
            ' are consulted.
            If Context.velvatixContext.DebugMode Then
                c.Caption = c.Key
            Else
                FldName = RemovePrefix(c.Key)
                SearchKey = c.Key
                ' Example: PartName Orders and key Qty give the search key Orders.Qty; without a
                ' part name both lookups below use Qty.
                If Not String.IsNullOrEmpty(PartName) Then
                    SearchKey = String.Format("{0}.{1}", PartName, c.Key)
                End If

                ' A part-specific entry beats a global one, and either one also overrides
                ' analysis-code columns that the resource path below would leave alone.
                If SatResourceProxy.UserVocabulary.ContainsKey(SearchKey) Then
                    c.Caption = SatResourceProxy.UserVocabulary(SearchKey)
                ElseIf SatResourceProxy.UserVocabulary.ContainsKey(c.Key) Then
                    c.Caption = SatResourceProxy.UserVocabulary(c.Key)
                Else
                    ' The resource lookup uses the prefix-stripped key, while the vocabulary
                    ' lookups above use the unmodified key.
                    AnalCap = Regex.Match(c.Key, "(?<=ANAL_)[A-Z][0-9]$|(?<=ANAL)[A-Z][0-9]$|(?<=Anal)[A-Z][0-9]$|(?<=[\\\/])[A-Z][0-9](?=[\\\/]+)|(?<=[\\\/])[A-Z][0-9]$|^Nc.+[0-9]$|^NC.+[0-9]$|(?<=AnalDesc)[A-Z][0-9]$").ToString
                    If String.IsNullOrEmpty(AnalCap) Then
                        c.Caption = ResStr(FldName)
                    End If
                End If
            End If
        Next

        Dim Vals As Array = [Enum].GetValues(GetType(GridEXBuiltInText))
        For Each e As Integer In Vals
            GridEx1.BuiltInTexts.Item(e) = ResStr(GridEx1.BuiltInTexts.Item(e))
        Next
    End Sub

    ''' <summary>
    ''' Sets the Captions of all Columns added to the GridEx from the UserVocabulary
    ''' </summary>
    ''' <param name="GridEx1">The GridEx</param>
    Public Sub ApplyUserVocabulary(ByRef GridEx1 As GridEX, PartName As String)
        ' Applies only the vocabulary steps of Localize(GridEX, PartName): columns without an
        ' entry keep their current caption, and built-in texts are not touched.
        If GridEx1.RootTable Is Nothing Then Exit Sub
        Dim SearchKey As String
        For Each c As GridEXColumn In GridEx1.RootTable.Columns
            If Context.velvatixContext.DebugMode Then
                c.Caption = c.Key
            Else
                SearchKey = c.Key
                If Not String.IsNullOrEmpty(PartName) Then
                    SearchKey = String.Format("{0}.{1}", PartName, c.Key)
                End If

                If SatResourceProxy.UserVocabulary.ContainsKey(SearchKey) Then
                    c.Caption = SatResourceProxy.UserVocabulary(SearchKey)
                ElseIf SatResourceProxy.UserVocabulary.ContainsKey(c.Key) Then
                    c.Caption = SatResourceProxy.UserVocabulary(c.Key)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Sets the HeaderNames of all DataGridViewColumns added to a KryptonDataGridView.
    ''' </summary>
    Private Sub LocalizeKryptonGrid(ByRef KryptonDataGrid As KryptonDataGridView)
        ' Headers are keyed on DataPropertyName rather than the column name, with the same
        ' analysis-code exclusion as the GridEX columns.
        If KryptonDataGrid.Columns.Count = 0 Then Exit Sub
        Dim AnalCap As String = String.Empty
        For Each c As DataGridViewColumn In KryptonDataGrid.Columns
            AnalCap = Regex.Match(c.DataPropertyName, "(?<=ANAL_)[A-Z][0-9]$|(?<=ANAL)[A-Z][0-9]$|(?<=Anal)[A-Z][0-9]$|(?<=[\\\/])[A-Z][0-9](?=[\\\/]+)|(?<=[\\\/])[A-Z][0-9]$|^Nc.+[0-9]$|^NC.+[0-9]$|(?<=AnalDesc)[A-Z][0-9]$").ToString
            If String.IsNullOrEmpty(AnalCap) Then
                c.HeaderText = ResStr(RemovePrefix(c.DataPropertyName))
            End If
        Next
    End Sub

    ''' <summary>
    ''' Localizes the panel of a UIPart and overrides its labels with the texts of the user vocabulary.
    ''' </summary>
    ''' <param name="_uipart">The UIPart to handle</param>
    Public Sub LocalizeUIPart(ByRef _uipart As UIPart)
        If _uipart Is Nothing Then Exit Sub
        ' The panel is localized first so that the vocabulary texts set below replace the resource
        ' texts, not the other way round.
        Localize(_uipart.Part.Panel)
        Dim vocabulary As Dictionary(Of String, String) = SatResourceProxy.UserVocabulary
        If vocabulary IsNot Nothing AndAlso vocabulary.Count > 0 Then
            Dim uiLabels As List(Of KryptonLabel) = _uipart.MyKryptonLabels(_uipart.Part.Panel)
            Dim Key As String
            For Each oLabel As KryptonLabel In uiLabels
                ' Label keys combine the part's id value with the label name after
                ' RemoveSuffixOfControl, so an id of 12 gives keys of the form 12.<name>.
                Key = String.Format("{0}.{1}", _uipart.GetIdValue.ToString, oLabel.Name.RemoveSuffixOfControl)
                If vocabulary.ContainsKey(Key) Then
                    ' Clearing UseMnemonic displays ampersands in vocabulary text literally, and
                    ' because Localize(Control) only sets resource text on KryptonLabels with
                    ' UseMnemonic on, a later pass over the panel leaves these labels as they are.
                    oLabel.UseMnemonic = False
                    oLabel.Values.Text = vocabulary.Item(Key)
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Based on the component type a different label text is read from the ressources:<br />
    ''' System.Windows.Forms.Label: Name<br />
    ''' ComponentFactory.Krypton.KryptonLabel: Name without prefix<br />
    ''' DataGridView.DataGridViewColumn: DataPropertyName<br />
    ''' GridEx.GridEXColumn: Key<br />
    ''' GridEx: Like GridEXColumn in each RootTable<br />
    ''' ComponentFactory.Krypton.KryptonButton: Name without prefix
    ''' </summary>
    ''' <param name="ctr">The Control to handle</param>
    Public Sub Localize(ByRef ctr As Control)
        ' UIParts are handed to LocalizeUIPart, which localizes their panel itself, so their child
        ' controls are not visited again here.
        If TypeOf ctr Is UIPart Then
            LocalizeUIPart(DirectCast(ctr, UIPart))
            Exit Sub
        End If
        ' Any exception raised while styling a text box is swallowed; the Exit Sub is then
        ' skipped, and control falls through to the child recursion at the end.
        Try
            ' Text boxes only get the configured font; a KryptonTextBox is styled only when its
            ' UseMnemonic flag is set.
            If TypeOf ctr Is TextBox Then
                ctr.Font = Context.velvatixContext.Font_Textbox
                Exit Sub
            ElseIf TypeOf ctr Is KryptonTextBox Then
                With DirectCast(ctr, KryptonTextBox)
                    If .UseMnemonic Then
                        .StateCommon.Content.Font = Context.velvatixContext.Font_Textbox
                        .StateActive.Border.Color1 = Drawing.Color.OrangeRed
                        .AlwaysActive = False
                        .BringToFront()
                    End If
                End With
                Exit Sub
            End If
        Catch ex As Exception
        End Try

        ' Plain WinForms labels use the full control name as key, while Krypton labels, buttons
        ' and the other controls below use the stripped name.
        If TypeOf ctr Is Label Then
            ctr.Text = ResStr(ctr.Name)
            ctr.TabStop = False
            Exit Sub
        ElseIf TypeOf ctr Is KryptonLabel Then
            With DirectCast(ctr, KryptonLabel)
                ' Krypton labels and link labels with UseMnemonic switched off keep their text,
                ' which is how LocalizeUIPart's vocabulary texts survive later passes.
                If .UseMnemonic Then
                    .Values.Text = ResStr(RemovePrefix(ctr.Name))
                End If
            End With
            ctr.TabStop = False
            Exit Sub
        ElseIf TypeOf ctr Is KryptonLinkLabel Then
            With DirectCast(ctr, KryptonLinkLabel)
                If .UseMnemonic Then
                    .Values.Text = ResStr(RemovePrefix(ctr.Name))
                End If
            End With
            Exit Sub
        ElseIf TypeOf ctr Is KryptonButton Then
            With DirectCast(ctr, KryptonButton)
                .Text = ResStr(RemovePrefix(ctr.Name))
            End With
            Exit Sub
        ElseIf TypeOf ctr Is KryptonHeaderGroup Then
            With DirectCast(ctr, KryptonHeaderGroup)
                ' Header groups, headers, forms, Krypton pages, tab controls and tool strips have
                ' no Exit Sub, so after their own texts are set their child controls are localized
                ' too.
                .ValuesPrimary.Heading = ResStr(RemovePrefix(.Name))
                .ValuesPrimary.Image = ResImg(RemovePrefix(.Name), Nothing)
            End With
        ElseIf TypeOf ctr Is KryptonHeader Then
            With DirectCast(ctr, KryptonHeader)
                .Values.Heading = ResStr(RemovePrefix(ctr.Name))
                .Values.Image = ResImg(RemovePrefix(ctr.Name), Nothing)
            End With
        ElseIf TypeOf ctr Is KryptonRadioButton Then
            With DirectCast(ctr, KryptonRadioButton)
                .Text = ResStr(RemovePrefix(ctr.Name))
            End With
            Exit Sub
        ElseIf TypeOf ctr Is KryptonForm Then
            With DirectCast(ctr, KryptonForm)
                .Text = ResStr(RemovePrefix(ctr.Name))
                ' The form's icon is read with ResIco under the same stripped name as its caption.
                .Icon = ResIco(RemovePrefix(ctr.Name))
            End With
        ElseIf TypeOf ctr Is ComponentFactory.Krypton.Navigator.KryptonPage Then
            With DirectCast(ctr, ComponentFactory.Krypton.Navigator.KryptonPage)
                .Text = ResStr(RemovePrefix(ctr.Name))
            End With
        ElseIf TypeOf ctr Is TabControl Then
            With DirectCast(ctr, TabControl)
                ' Tab page texts use the unstripped page name; the pages themselves are then
                ' visited by the child recursion below like any other child control.
                For Each t As TabPage In .TabPages
                    t.Text = ResStr(t.Name)
                Next
            End With
        ElseIf TypeOf ctr Is ToolStrip Then
            LocalizeToolStrip(DirectCast(ctr, ToolStrip))

        ElseIf TypeOf ctr Is GridEX Then
            ' Grids found during recursion get resource captions only; vocabulary captions come
            ' only from Localize(GridEX, PartName) or ApplyUserVocabulary.
            LocalizeGridEx(DirectCast(ctr, GridEX))
            Exit Sub
        ElseIf TypeOf ctr Is KryptonDataGridView Then
            LocalizeKryptonGrid(DirectCast(ctr, KryptonDataGridView))
            Exit Sub
        End If

        ' Calling Localize on a form reaches nested containers at any depth, but not the children
        ' of grids or of the controls that exit early above.
        If ctr.Controls.Count > 0 Then
            For Each c As Control In ctr.Controls
                Localize(c)
            Next
        End If
    End Sub
End Module
