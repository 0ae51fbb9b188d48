' Hosts the batch-file editor inside the main application. It loads the batch grammar into the
' syntax editor and merges its Execution ribbon while the editor is shown. It also handles
' completion, help links, commenting, formatting, breakpoints and file drops. Runs go through
' Cmd_RunScript, which saves the document or writes the selection to a temporary file and then
' passes a command line to the parent's RunCommand; _ResetRunButtons undoes the per-run changes
' once execution ends. Methods that may be called off the UI thread marshal back with Invoke or
' BeginInvoke, using the delegate types declared at the top. DoSyntaxCheck looks for undefined
' GOTO/CALL labels and unclosed parenthesis blocks, and reports the first one through
' ShowErrTooltip, the status label and a squiggle line.
Imports ActiproSoftware.SyntaxEditor
Imports ActiproSoftware.SyntaxEditor.Addons.Dynamic
Imports System.Text
Imports System.IO
Imports PSP.Components


<DoNotObfuscate()>
Partial Friend Class BATEditorControl
    Inherits UserControlEditorBase

    ''' <summary>
    ''' Delegate types used with Invoke and BeginInvoke below, so that status, tooltip, button and
    ''' busy updates run on the control's UI thread; each matches the signature of the method it
    ''' wraps.
    ''' </summary>
    Delegate Sub _ResetAutoStep()
    Delegate Sub _ShowErrTooltip(ByVal message As String, ByVal line As Integer, ByVal offset As Integer, ByVal positionalmessage As String, ByVal errlength As Integer)
    Delegate Sub _WriteStatus(ByVal text As String, ByVal color As Integer, ByVal toolTip As String)
    Delegate Sub __ResetRunButtons()
    Delegate Sub _ButtonState_Step()
    Delegate Sub _ButtonState_StepNoDebug()
    Delegate Sub _ButtonState_Suspend()
    Delegate Sub _ShowBusy()
    Friend mytempname As String = ""
    ''' <summary>
    ''' Set by the first automatic outlining pass, so code block regions are collapsed only once per
    ''' load and not after every later reparse.
    ''' </summary>
    Friend hasInit As Boolean = False
    ''' <summary>
    ''' Pause request state read by isPausedStep: 0 means none, 1 means a halt was requested, 2
    ''' means armed to halt on the next check.
    ''' </summary>
    Friend _haltOnNextStep As Integer = 0
    ''' <summary>
    ''' Line index at or beyond which isBreakpointLine reports one step-over stop; -1 means no
    ''' step-over is pending.
    ''' </summary>
    Friend _stepover As Integer = -1

    Private WithEvents languageHelper As EditorSnapin.PSLanguage
    ''' <summary>
    ''' Last status text and colour passed to WriteStatus, kept so ShowMenu can put them back on the
    ''' parent form's status label when this editor is shown again.
    ''' </summary>
    Private _statustext As String = ""
    Private _statuscolor As Integer = 0
    ''' <summary>
    ''' Selection-margin colours saved per line index at the start of a selection run and put back
    ''' by _ResetRunButtons.
    ''' </summary>
    Private _linecolors() As Color
    ''' <summary>
    ''' True from the start of a selection run until _ResetRunButtons, which uses it to decide
    ''' whether to undo the grey background and margin colours.
    ''' </summary>
    Private _isSelectionRun As Boolean
    Private _isExecuting As Boolean
    Private _autostep As Boolean
    Private _memberlist As ActiproSoftware.SyntaxEditor.IntelliPromptMemberList
    ''' <summary>
    ''' Message of the last DoSyntaxCheck, empty when the text passed; the indicator-margin hover
    ''' shows it.
    ''' </summary>
    Private _errmsg As String = ""
    Private rc As DevComponents.DotNetBar.RibbonControl
    Private _bar2v As Boolean
    ''' <summary>
    ''' These three keep the document's real file name and modified flag while a run swaps in the
    ''' temporary file name; _iscopyscript tells _ResetRunButtons to put the real name back.
    ''' </summary>
    Private _ismodifiedscript As Boolean
    Private _isOldFileName As String = ""
    Private _iscopyscript As Boolean
    Private _laststart As Integer
    Private _lastlength As Integer
    Private _funclist As New Dictionary(Of String, Positioner)
    ''' <summary>
    ''' Arguments entered through the Arguments ribbon buttons and appended to the command line in
    ''' Cmd_RunScript; empty means none.
    ''' </summary>
    Private _txtArgument As String = ""
    Private _skipmodification As Boolean
    ''' <summary>
    ''' Target line index for a run-to-cursor stop, consumed by isBreakpointLine; -1 means none, and
    ''' suspend or reset set it back to -1.
    ''' </summary>
    Private _toCursor As Integer = -1
    Dim _quoteText As String = ""
    ''' <summary>
    ''' Lower-cased texts of collapsed outlining nodes, filled by PreserveNodeStatus and read by
    ''' ResetNodeStatus to collapse matching nodes again.
    ''' </summary>
    Dim _nodeStatus As New SortedList

    Public Sub New(ByVal parent As PSPlusApp)
        ' _parent is stored before InitializeComponent and before the Load event, because
        ' Control_Load reads the member list image list from it.
        _parent = parent
        ' DoEvents before and after InitializeComponent lets pending window messages be processed
        ' around building the designer controls.
        Application.DoEvents()
        InitializeComponent()
        Application.DoEvents()
    End Sub

    Public Overrides Sub ShowMenu()
        Me.ActiveControl = MyBase.SyntaxEditorMain
        ' _merged makes repeated ShowMenu calls merge the Execution bars only once; HideMenu
        ' clears it after unmerging.
        If Not _parent Is Nothing AndAlso Not _merged Then
            _merged = True
            rc = _parent.GetRibbonControl
            Me.Execution.MergeRibbonBars(rc)
            ' GlobalVars.selectedTab holds the tab name HideMenu saved. The Execution tab is
            ' reselected when nothing was saved or when the saved tab was an Execution tab; any
            ' other saved tab is left as the ribbon has it.
            If GlobalVars.selectedTab Is Nothing Then
                rc.SelectedRibbonTabItem = Me.Execution.RibbonTabItem
            ElseIf GlobalVars.selectedTab.ToLower.EndsWith(".execution") Then
                rc.SelectedRibbonTabItem = Me.Execution.RibbonTabItem
            End If
            rc.RecalcLayout()
            ' omit False shows the current error again even if it equals the last one shown, so
            ' switching back to this editor redisplays any error.
            DoSyntaxCheck(False)
        End If

        ' When a different editor control owns the running debug session, Run is disabled and
        ' Cancel enabled here, so this editor does not offer a second run.
        If (PlusHost.main.debugControl IsNot Nothing AndAlso
            PlusHost.main.debugControl.isRunning() AndAlso
            Not Me Is PlusHost.main.debugControl) Then
            PRV_ButtonState_StepNoDebug()
        End If

        Try
            Try

            ' The caret label here uses the display line and column, while SelectionChanged builds
            ' it from document positions plus one.
            Dim Text As String = "Line " & CType(SyntaxEditorMain.Caret.DisplayDocumentPosition.Line, String) _
                            & " Char " & CType(SyntaxEditorMain.Caret.DisplayCharacterColumn, String)
                CType(ParentForm, PSPlusApp).LabelPosition.Text = Text
            Catch ex As Exception
                CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
            End Try
            ' Restores this editor's last status text and colour on the parent form's label.
            WriteStatus(_statustext, _statuscolor)
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)

        End Try
    End Sub

    Public Overrides Sub HideMenu()
        Try
            ' The error balloon and any open IntelliPrompt popups are closed so none stay visible
            ' after the editor is hidden.
            If (ToolTip1.Active) Then
                ToolTip1.Hide(SyntaxEditorMain)
            End If
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        End Try

        Try
            If (SyntaxEditorMain.IntelliPrompt.MemberList.Visible) Then
                SyntaxEditorMain.IntelliPrompt.MemberList.Abort()
            End If
            If (SyntaxEditorMain.IntelliPrompt.ParameterInfo.Visible) Then
                SyntaxEditorMain.IntelliPrompt.ParameterInfo.Hide()
            End If
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        End Try


        If Not _parent Is Nothing AndAlso _merged Then
            _merged = False
            Dim c As DevComponents.DotNetBar.RibbonControl = _parent.GetRibbonControl

            ' The current tab name is saved before the merged bars are removed, so the next
            ' ShowMenu can decide whether to reselect the Execution tab; with no tab selected, the
            ' first visible one is picked instead.
            If c.SelectedRibbonTabItem Is Nothing Then
                c.SelectFirstVisibleRibbonTab()
            Else
                GlobalVars.selectedTab = c.SelectedRibbonTabItem.Name
            End If
            Me.Execution.RemoveMergedRibbonBars(c)
            ' If removing the merged bars leaves no tab selected, the first visible tab is
            ' selected again.
            If c.SelectedRibbonTabItem Is Nothing Then
                c.SelectFirstVisibleRibbonTab()
            End If
            ' Squiggles from this editor's syntax check are removed while it is hidden; ShowMenu
            ' runs the check again.
            ClearSquiggleLine()

            If PlusHost.main.debugState = PlusHost.main.Enumdebugstate.inactive Then
            End If

        End If
    End Sub

    ''' <summary>
    ''' Drops the references to the parent application and the language helper when the control is
    ''' disposed.
    ''' </summary>
    Private Sub PSEditorControl_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Disposed
        _parent = Nothing
        languageHelper = Nothing
    End Sub

    Private Sub Control_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Dim localPath As String = Path.GetDirectoryName(Application.ExecutablePath)
            ' The batch grammar is read from Internal\Parser\batch.xml below the executable's
            ' folder. If loading fails, the exception is logged and the rest of the setup in this
            ' Try is skipped, including the member list setup.
            Dim parserPath As String = localPath & "\Internal\Parser\batch.xml"
            With SyntaxEditorMain.Document
                .Language.IsUpdating = True
                .LoadLanguageFromXml(parserPath)
                .Outlining.Mode = OutliningMode.Automatic
                With .Language
                    ' The Warn highlighting style gets an orange background without bold while the
                    ' language is marked as updating.
                    .HighlightingStyles("Warn").BackColor = Color.FromArgb(254, 145, 78)
                    .HighlightingStyles("Warn").Bold = ActiproSoftware.ComponentModel.DefaultableBoolean.False
                End With
                .Language.IsUpdating = False
            End With
            TimerSnippetInserted.Interval = 10
            _memberlist = SyntaxEditorMain.IntelliPrompt.MemberList
            ' Adds '-' to the characters the member list accepts inside a word, so names
            ' containing hyphens can be typed while the list stays open.
            _memberlist.AllowedCharacters.Add("-"c)
            _memberlist.ImageList = _parent.GetContextMenuImageList
            Application.DoEvents()
            ToolTip1.IsBalloon = True
            ToolTip1.ToolTipIcon = ToolTipIcon.Warning
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        End Try
    End Sub

    Public Overrides Sub SyntaxEditorMain_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
        Dim ctrl As Boolean,
                    shift As Boolean,
                    shiftandcontrol As Boolean

        ' Any key press hides the error balloon first.
        If (ToolTip1.Active) Then
            ToolTip1.Hide(SyntaxEditorMain)
        End If

        Try

            ' The modifier tests compare for equality, so Ctrl+Shift+Space does not count as Ctrl
            ' and takes neither the snippet path nor the completion path.
            shift = (Control.ModifierKeys = Keys.Shift)
            ctrl = (Control.ModifierKeys = Keys.Control)
            shiftandcontrol = (Control.ModifierKeys = (Keys.Control Or Keys.Shift))

            If SyntaxEditorMain.SelectedView.SelectedText = "" Then
                ' Ctrl+Space with no selection first tries to expand a code snippet shortcut at
                ' the caret; only when there is none does completion run.
                If e.KeyCode = Keys.Space And ctrl Then
                    If SyntaxEditorMain.IntelliPrompt.CodeSnippets.CheckForCodeSnippetShortcut(GlobalVars._PSCodeSnippets) Then
                        e.Handled = True
                    Else
                        Dim tempword As String = ""
                        Me.Cursor = Cursors.AppStarting
                        tempword = SyntaxEditorMain.SelectedView.GetCurrentWordText

                        ' When the word before the caret ends in !, ^, &, @ or %, that character
                        ' is deleted and passed to DoTrigger as the trigger text. For example,
                        ' typing 'echo %' and then Ctrl+Space removes the % and starts completion
                        ' with '%'. Any other last character gives an empty trigger.
                        If tempword.Length > 0 Then
                            tempword = tempword.Substring(tempword.Length - 1)
                            Select Case tempword
                                Case "!", "^", "&", "@", "%"
                                    SyntaxEditorMain.SelectedView.Backspace()
                                Case Else
                                    tempword = ""
                            End Select

                        End If
                        languageHelper.DoTrigger("tab", SyntaxEditorMain, _memberlist, tempword, _quoteText)
                        e.Handled = True
                        Me.Cursor = Cursors.Default
                    End If
                End If
            End If

            Select Case e.KeyCode
                Case Keys.F5
                    'Simulate start button click
                    If ButtonItemRun.Enabled Then
                        ' F5 runs the whole script only while the Run button is enabled, so it
                        ' follows the same run and debug state as the ribbon.
                        Cmd_RunScript(run_options.normal)
                    End If
                    e.Handled = True
                Case Keys.Right
                    ' With text selected, Right returns before the Enter handling and leaves
                    ' e.Handled False, so the editor still moves the caret.
                    If Me.SyntaxEditorMain.SelectedView.SelectedText <> "" Then
                        If e.Shift And e.Control AndAlso Me.SyntaxEditorMain.SelectedView.Selection.Mode = SelectionModes.Block Then

                            Dim lines() As String = SyntaxEditorMain.SelectedView.SelectedText.Split(ControlChars.Lf)
                            For Each line As String In lines
                                If line.Contains(ControlChars.Tab) Then
                                End If
                            Next

                        End If
                        Exit Sub
                    End If
                Case Keys.Enter
                    ' Ctrl+Shift+Enter sends code to the console: the current line when nothing is
                    ' selected, otherwise the selected text, after which the selection is
                    ' collapsed. isScriptExecuting is set before each send.
                    If shiftandcontrol Then
                        Try
                            If SyntaxEditorMain.SelectedView.SelectedText = "" Then

                                ' Only the no-selection path releases the host and sends a virtual
                                ' key code first; it leaves e.Handled False, so the editor also
                                ' processes the Enter.
                                GlobalVars._mainapp.PlusHost1.ReleaseHost()
                                NativeAPI.Native.SendVKCode(27, 1)
                                GlobalVars.isScriptExecuting = True
                                GlobalVars._mainapp.ct.SendTextToConsole(SyntaxEditorMain.SelectedView.CurrentDocumentLine.Text, True)

                            Else
                                e.Handled = True
                                GlobalVars._mainapp.ct.SendEsc()
                                GlobalVars.isScriptExecuting = True
                                GlobalVars._mainapp.ct.SendTextToConsole(SyntaxEditorMain.SelectedView.SelectedText, True)
                                SyntaxEditorMain.SelectedView.Selection.Collapse()
                            End If

                        Catch ex As Exception
                            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
                        End Try
                    End If
            End Select
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        End Try
    End Sub




    Private Sub SyntaxEditorMain_IntelliPromptMemberListClosed(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles SyntaxEditorMain.IntelliPromptMemberListClosed
        'ctrl and I code replace
        If e.Cancel OrElse _memberlist.SelectedItem.Tag Is Nothing Then Return

        ' Member list items tagged 'i' start another tab completion step once the list closes;
        ' cancelled closes and untagged items do nothing.
        Select Case _memberlist.SelectedItem.Tag
            Case Nothing
            Case "i"
                Application.DoEvents()

                languageHelper.DoTrigger("tab", SyntaxEditorMain, _memberlist, "", "")

        End Select

    End Sub

    Private Sub SyntaxEditorMain_PasteDragDrop(ByVal sender As Object, ByVal e As ActiproSoftware.SyntaxEditor.PasteDragDropEventArgs) Handles SyntaxEditorMain.PasteDragDrop

        Dim shift As Boolean = (Control.ModifierKeys = Keys.Shift)
        Dim ctrl As Boolean = (Control.ModifierKeys = Keys.Control)
        ' For any file drop, the effect is Link with Shift and Copy otherwise, and e.Text gets the
        ' placeholder 'Data'. The Drag case below overwrites it; for a paste of a file list the
        ' placeholder stays.
        If e.DataObject.GetDataPresent(DataFormats.FileDrop) Then
            If shift Then
                e.DragEventArgs.Effect = DragDropEffects.Link
            ElseIf ctrl Then
                e.DragEventArgs.Effect = DragDropEffects.Copy
            Else
                e.DragEventArgs.Effect = DragDropEffects.Copy
            End If
            e.Text = "Data"
        End If

        Select Case e.Source

            Case PasteDragDropSource.Drag

                If e.DataObject.GetDataPresent(DataFormats.FileDrop) Then
                    Dim mstr As String = ""
                    ' Ctrl-drop inserts text for the first file only. It looks in the Hints folder
                    ' for a template named after the extension, for example '.cmd_shortcut.txt'
                    ' for run.cmd, and replaces %filename% in it. With no template, or an empty or
                    ' unreadable one, the plain path is inserted.
                    If ctrl Then
                        Dim files As Object
                        files = e.DataObject.GetData(DataFormats.FileDrop)
                        If TypeOf (files) Is Array Then
                            Dim files2 As Array = CType(files, Array)
                            If files2.Length > 0 Then
                                mstr = files2(0)
                            End If
                        Else
                            mstr = CType(files, String)
                        End If
                        Dim ps1Ext As String = Path.GetExtension(mstr).ToLower
                        Dim ps1ext_shortcut As String = ps1Ext & "_shortcut.txt"
                        Dim ps1shortcutFile = Path.Combine(cGetFolder.GetAppFolder(PermissionCheck.PermissionChecker.FolderType.Hints), ps1ext_shortcut)
                        Dim shortcuttext As String = ReadTextFile(ps1shortcutFile)
                        If shortcuttext <> "" Then
                            e.Text = shortcuttext.Replace("%filename%", files(0))
                        Else
                            e.Text = mstr
                        End If
                    ElseIf shift Then
                        Dim files As Object
                        files = e.DataObject.GetData(DataFormats.FileDrop)

                        If TypeOf (files) Is Array Then
                            Dim files2 As Array = CType(files, Array)
                            e.Text = String.Join(ControlChars.CrLf, files2.OfType(Of String)())
                        Else
                            e.Text = CType(files, String)
                        End If
                    Else
                        ' A plain drop opens each file with a listed extension through the parent
                        ' instead of inserting it. If even one file was opened, nothing is
                        ' inserted: dropping a.ps1 together with b.txt opens a.ps1 and inserts no
                        ' text for b.txt. Only when no file matched are all paths inserted, one
                        ' per line.
                        Dim isScript As Boolean = False
                        Dim files As Object
                        files = e.DataObject.GetData(DataFormats.FileDrop)
                        If TypeOf (files) Is Array Then
                            For Each item As String In CType(files, Array)
                                Select Case Path.GetExtension(item).ToLower
                                    Case ".ps1", ".psm1", ".psd1", ".xml", ".ps1xml", ".vb", ".cs", ".htm", ".html", ".vbs", ".sql"
                                        _parent.OpenFile(item)
                                        isScript = True
                                End Select
                            Next
                        Else
                            ' When the drop data is a single string rather than an array, the same
                            ' extension test is applied to that one path.
                            Dim items As String = Path.GetExtension(files).ToLower
                            Select Case items
                                Case ".ps1", ".psm1", ".psd1", ".xml", ".ps1xml", ".vb", ".cs", ".htm", ".html", ".vbs", ".sql"
                                    _parent.OpenFile(files)
                                    isScript = True
                            End Select
                        End If
                        If isScript Then
                            e.Text = Nothing
                        Else
                            If TypeOf (files) Is Array Then
                                Dim files2 As Array = CType(files, Array)
                                e.Text = String.Join(ControlChars.CrLf, files2.OfType(Of String)())
                            Else
                                e.Text = CType(files, String)
                            End If
                        End If
                    End If

                End If

        End Select

    End Sub

    Public Overrides Sub InvokeHelp()
        Dim tword As String = SyntaxEditorMain.SelectedView.GetCurrentWordText
        ' When the caret is on a space, the token before the current one becomes the help word; a
        ' failure there is logged and the space is kept.
        If tword = " " Then
            Try
                Dim dymtoken As DynamicToken = CType(SyntaxEditorMain.SelectedView.GetCurrentToken(), DynamicToken)
                Dim ts As TokenStream = SyntaxEditorMain.Document.GetTokenStream(dymtoken)
                dymtoken = CType(ts.ReadReverse, DynamicToken)
                tword = SyntaxEditorMain.Document.GetTokenText(dymtoken)
            Catch ex As Exception
                CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
            End Try
        End If
        ' An empty word opens the general 'Code Editor' help topic.
        If tword = "" Then
            tword = "Code Editor"
        End If
        GlobalVars._mainapp.ShowHelpForTopic(tword)
    End Sub

    Private Sub SyntaxEditorMain_SelectionChanged(ByVal sender As Object, ByVal e As ActiproSoftware.SyntaxEditor.SelectionEventArgs) Handles SyntaxEditorMain.SelectionChanged
        Dim t As PSPlusApp
        Try

            If Not Me.ParentForm Is Nothing Then
                t = ParentForm
                ' Document positions are zero-based, so one is added to show line and character
                ' counted from 1.
                Dim Text As String = "Line " & (e.CaretDocumentPosition.Line + 1).ToString _
                                           & " Char " & (e.CaretDocumentPosition.Character + 1).ToString
                t.LabelPosition.Text = Text
            End If

        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        End Try
        ' The syntax check runs only when the caret moves to another line after an edit. It uses
        ' omit True, so an unchanged error is not shown again. _isDirty is cleared first, so
        ' further line changes do not repeat the check until the next edit.
        If e.LastCaretDocumentPosition.Line <> e.CaretDocumentPosition.Line AndAlso _isDirty = True Then
            _isDirty = False
            DoSyntaxCheck(True)
        End If
    End Sub

    Private Sub SyntaxEditorMain_ViewMouseHover(ByVal sender As Object, ByVal e As ActiproSoftware.SyntaxEditor.EditorViewMouseEventArgs) Handles SyntaxEditorMain.ViewMouseHover
        'Show syntax error here:
        Select Case e.HitTestResult.Target
            Case SyntaxEditorHitTestTarget.IndicatorMargin
                If e.HitTestResult.DisplayLine.IsFirstForDocumentLine Then
                    ' Iterate through the indicators on the first display line of the document line.
                    If Not e.HitTestResult.DocumentLine Is Nothing Then
                        Dim indicators() As ActiproSoftware.SyntaxEditor.Indicator = e.HitTestResult.DocumentLine.GetAllVisibleIndicators()
                        ' Indicators are scanned from last to first. The first one with a glyph
                        ' and the name 'syntaxerror' sets the tooltip to the stored _errmsg,
                        ' escaped so markup characters in the message show as plain text.
                        For index As Integer = indicators.Length - 1 To 0 Step -1
                            Dim indicator As ActiproSoftware.SyntaxEditor.Indicator = indicators(index)
                            If indicator.HasGlyph Then
                                If indicator.Name = "syntaxerror" Then
                                    Try
                                        e.ToolTipText = String.Format(My.Resources.Messages.LineContainsError, ActiproSoftware.SyntaxEditor.IntelliPrompt.EscapeMarkupText(_errmsg))
                                    Catch ex As Exception
                                        CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
                                    End Try
                                    Exit For
                                End If
                            End If
                        Next
                    End If
                End If
            Case SyntaxEditorHitTestTarget.Text
                If Not e.HitTestResult.Token Is Nothing Then
                    ' A tooltip already set by an earlier handler is kept. Otherwise URL and file
                    ' path tokens get a Ctrl+click hint, which ViewMouseDown acts on.
                    If e.ToolTipText IsNot Nothing Then
                        Exit Sub
                    End If
                    Try
                        If Not e.HitTestResult.Token Is Nothing AndAlso e.HitTestResult.Token.Key = "CommentURL" Then
                            e.ToolTipText = Me.SyntaxEditorMain.Document.GetTokenText(e.HitTestResult.Token) & "<br/><b>CTRL + click to follow link</b>"
                        ElseIf Not e.HitTestResult.Token Is Nothing AndAlso e.HitTestResult.Token.Key = "FilePathToken" Then
                            e.ToolTipText = Me.SyntaxEditorMain.Document.GetTokenText(e.HitTestResult.Token) & "<br/><b>CTRL + click to open windows explorer</b>"
                        End If
                    Catch ex As Exception
                        CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
                    End Try
                End If
        End Select
    End Sub
    Public Overrides Sub SyntaxEditorMain_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim enb As Boolean
        If e.Button = Windows.Forms.MouseButtons.Right Then
            ' A right-click over text shows the context menu at the click point. Paste is enabled
            ' only when the view can paste, and Copy and Cut only when text is selected.
            Select Case SyntaxEditorMain.HitTest(e.Location).Target
                Case SyntaxEditorHitTestTarget.Text
                    Dim pos As Point
                    pos = (e.Location)
                    PasteToolStripMenuItemBase.Enabled = Me.SyntaxEditorMain.SelectedView.CanPaste
                    enb = Not SyntaxEditorMain.SelectedView.SelectedText = ""
                    CopyToolStripMenuItemBase.Enabled = enb
                    CutToolStripMenuItemBase.Enabled = enb
                    ContextMenuStripBase.Show(Me, pos)
            End Select
        ElseIf e.Button = Windows.Forms.MouseButtons.Left Then
            Select Case SyntaxEditorMain.HitTest(e.Location).Target
                ' A left-click in the indicator margin on a line marked 'syntaxerror' clears
                ' _lasterrmsg, so DoSyntaxCheck(True) shows the error again even if it is
                ' unchanged. On any other line the click toggles a breakpoint.
                Case SyntaxEditorHitTestTarget.IndicatorMargin
                    ' The click point is turned into a document offset and then into the index of
                    ' the line holding it.
                    Dim offset As Integer = SyntaxEditorMain.SelectedView.LocationToOffset(e.Location)
                    Dim line As Integer = SyntaxEditorMain.Document.OffsetToPosition(offset).Line
                    If SyntaxEditorMain.Document.Lines(line).LineIndicators.Contains("syntaxerror") Then
                        _lasterrmsg = ""
                        DoSyntaxCheck(True)
                    Else
                        ToggleBreakpoint(line)
                    End If
            End Select
        End If
    End Sub
    Private Sub SyntaxEditorMain_KeyTyped(ByVal sender As Object, ByVal e As ActiproSoftware.SyntaxEditor.KeyTypedEventArgs) Handles SyntaxEditorMain.KeyTyped
        ' Shift+Enter reformats the whole document; Ctrl+G is cancelled and opens the go-to-line
        ' dialog instead.
        If e.KeyData = (Keys.Enter Or Keys.Shift) Then
            FormatDocument()

        ElseIf e.KeyData = (Keys.G Or Keys.Control) Then
            e.Cancel = True
            SyntaxEditorMain.ShowGoToLineForm(Me)
        End If
        ' Masking with KeyCode ignores modifiers, so Enter with or without Shift or Ctrl closes
        ' any open member list or parameter info.
        If (e.KeyData And Keys.KeyCode) = Keys.Enter Then
            If (SyntaxEditorMain.IntelliPrompt.MemberList.Visible()) Then
                SyntaxEditorMain.IntelliPrompt.MemberList.Abort()
            End If
            If (SyntaxEditorMain.IntelliPrompt.ParameterInfo.Visible()) Then
                SyntaxEditorMain.IntelliPrompt.ParameterInfo.Hide()
            End If
        End If
    End Sub
    Private Sub SyntaxEditorMain_ViewMouseDown(ByVal sender As Object, ByVal e As ActiproSoftware.SyntaxEditor.EditorViewMouseEventArgs) Handles SyntaxEditorMain.ViewMouseDown

        Try

            If Not e.HitTestResult.Token Is Nothing AndAlso e.HitTestResult.Token.Key = "CommentURL" Then
                ' Ctrl+left-click on a URL token starts the token text as a process, which opens
                ' it with its shell handler, and cancels the editor's own click handling.
                If e.Button = MouseButtons.Left And Control.ModifierKeys = Keys.Control Then
                    e.Cancel = True
                    System.Diagnostics.Process.Start(Me.SyntaxEditorMain.Document.GetTokenText(e.HitTestResult.Token))
                    Exit Sub
                End If
            ElseIf Not e.HitTestResult.Token Is Nothing AndAlso e.HitTestResult.Token.Key = "FilePathToken" Then
                If e.Button = MouseButtons.Left And Control.ModifierKeys = Keys.Control Then
                    e.Cancel = True
                    Dim rpath As String = Me.SyntaxEditorMain.Document.GetTokenText(e.HitTestResult.Token)
                    ' A path that is neither a file nor a folder, such as a relative one, is
                    ' resolved through the host with a resolve-path command. Single quotes are
                    ' doubled so the path stays one quoted string, and an empty result ends with a
                    ' message.
                    If Not File.Exists(rpath) AndAlso
                        Not Directory.Exists(rpath) Then
                        Try
                            Dim myrPath As String = _parent.ExecuteSilentReturnString("resolve-path '" & rpath.Replace("'", "''") & "'")
                            If myrPath = "" Then
                                DevComponents.DotNetBar.MessageBoxEx.Show("Unable to resolve path """ & rpath & """.", "Path not found", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                Exit Sub
                            Else
                                rpath = myrPath
                            End If
                        Catch ex As Exception
                            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
                        End Try
                    End If
                    ' A folder opens in Explorer; for a file, the '/select,' switch opens its
                    ' folder with the file selected.
                    If Directory.Exists(rpath) Then
                        Dim iopath As New ProcessStartInfo
                        iopath.Arguments = rpath
                        iopath.FileName = "explorer.exe"
                        Process.Start(iopath)
                    ElseIf File.Exists(rpath) Then
                        Dim iopath As New ProcessStartInfo
                        iopath.Arguments = "/select," & rpath
                        iopath.FileName = "explorer.exe"
                        Process.Start(iopath)
                    Else
                        DevComponents.DotNetBar.MessageBoxEx.Show("Path """ & rpath & """ not found.", "Path not found", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                    Exit Sub
                End If
            ElseIf e.HitTestResult.Target = SyntaxEditorHitTestTarget.IndicatorMargin Then
                Dim line As ActiproSoftware.SyntaxEditor.DocumentLine = e.HitTestResult.DocumentLine
            End If
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        End Try


    End Sub

    Private Sub SyntaxEditorMain_DocumentAutomaticOutliningComplete(ByVal sender As Object, ByVal e As ActiproSoftware.SyntaxEditor.DocumentModificationEventArgs) Handles SyntaxEditorMain.DocumentAutomaticOutliningComplete
        ' Only the first automatic outlining pass collapses every 'CodeBlockRegion' descendant.
        ' After that, hasInit stops later passes from collapsing nodes again once the user has
        ' expanded them.
        If hasInit Then Exit Sub
        SyntaxEditorMain.Document.Outlining.RootNode.CollapseDescendants("CodeBlockRegion")
        hasInit = True
    End Sub

    Private Sub SyntaxEditorMain_IntelliPromptParameterInfoSelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SyntaxEditorMain.IntelliPromptParameterInfoSelectedIndexChanged

        ' When the parameter info belongs to a function definition, the text for the selected
        ' overload is rebuilt for the current parameter index, and the popup is resized at its
        ' current position.
        If SyntaxEditorMain.IntelliPrompt.ParameterInfo.Visible And TypeOf SyntaxEditorMain.IntelliPrompt.ParameterInfo.Context Is EditorSnapin.FuncDef Then

            SyntaxEditorMain.IntelliPrompt.ParameterInfo.Info(SyntaxEditorMain.IntelliPrompt.ParameterInfo.SelectedIndex) = TypeLib.GetQuickInfoForFunctionDeclaration(SyntaxEditorMain, SyntaxEditorMain.IntelliPrompt.ParameterInfo.Context, SyntaxEditorMain.IntelliPrompt.ParameterInfo.ParameterIndex, SyntaxEditorMain.IntelliPrompt.ParameterInfo.SelectedIndex)
            SyntaxEditorMain.IntelliPrompt.ParameterInfo.MeasureAndResize(SyntaxEditorMain.IntelliPrompt.ParameterInfo.Bounds.Location)
        End If
    End Sub

    Private Sub SyntaxEditorMain_IntelliPromptTipLinkClick(ByVal sender As Object, ByVal e As ActiproSoftware.SyntaxEditor.IntelliPromptTipLinkClickEventArgs) Handles SyntaxEditorMain.IntelliPromptTipLinkClick
        ' Tip links starting with 'F1:' close the member list and open help for the text after the
        ' prefix; for example 'F1:echo' opens the 'echo' topic.
        If e.HRef.StartsWith("F1:") Then
            SyntaxEditorMain.IntelliPrompt.MemberList.Abort()
            Try
                Dim wrd As String = e.HRef.Substring(3)
                GlobalVars._mainapp.ShowHelpForTopic(wrd)
            Catch ex As Exception
                CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
            End Try
        ElseIf e.HRef.StartsWith("wmi:") Then


            'Via unused hyperlink - replace word
            Dim wrd = e.HRef.Substring(4)

            Dim token As TokenBase
            'Replace property or verb with string entered
            'Get first word
            token = SyntaxEditorMain.SelectedView.GetCurrentToken

            ' token.ID is used as a Boolean here, so any non-zero ID steps back one token. If that
            ' token has ID 1, the stream reads forward, and once more if that token also has ID 1;
            ' the token reached last is the one replaced.
            If token.ID Then
                Dim tokenstream As TokenStream = SyntaxEditorMain.Document.GetTokenStream(token)
                token = CType(tokenstream.ReadReverse, TokenBase)
                If token.ID = 1 Then
                    token = CType(tokenstream.Read, TokenBase)
                    If token.ID = 1 Then
                        token = CType(tokenstream.Read, TokenBase)
                    End If
                End If
            End If

            ' Replaces the chosen token's whole range with the link text.
            SyntaxEditorMain.Document.ReplaceText(DocumentModificationType.Undefined, New TextRange(token.StartOffset, token.EndOffset), wrd)
            Me.Focus()
            Application.DoEvents()
            languageHelper.DoTrigger("autocomplete2", SyntaxEditorMain, _memberlist, "", "")
        Else
            ' Any other link only shows an information message.
            DevComponents.DotNetBar.MessageBoxEx.Show("This could open a more detailed help window or redirect to some reference web site", "Batch File", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub

    Private Sub SyntaxEditorMain_IntelliPromptTipImageRequested(ByVal sender As Object, ByVal e As ActiproSoftware.SyntaxEditor.IntelliPromptTipImageRequestedEventArgs) Handles SyntaxEditorMain.IntelliPromptTipImageRequested
        Dim p As String = e.Source.ToLower
        ' Only the 'f1' image source, compared in lower case, gets the help icon; other sources
        ' get no image.
        If p = "f1" Then e.Image = My.Resources.Resources.help2

    End Sub

    Private Sub SyntaxEditorMain_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles SyntaxEditorMain.MouseDown
        ' Clicking in the editor hides the error balloon.
        If (ToolTip1.Active) Then
            ToolTip1.Hide(SyntaxEditorMain)
        End If
    End Sub


    Private Sub SyntaxEditorMain_KeyTyping1(ByVal sender As Object, ByVal e As ActiproSoftware.SyntaxEditor.KeyTypingEventArgs)
        On Error Resume Next
        If e.KeyData = Keys.Tab Then
            Dim h = e.Command
            e.Command = Nothing
            e.Command = h
        End If

    End Sub

    Private Sub StepOut()
        ' Stepping out makes the debugger wait for the previous source and sets _stepOut, which
        ' isBreakpointLine clears at the next step-over stop.
        GlobalVars._waitSource = GlobalVars._previousSource
        GlobalVars._stepOut = True

        PRV_ButtonState_Step()
        PlusHost.main._isExit = True
        ' The current-statement highlight is cleared and the editor disabled until a suspend or
        ' the end of execution enables it again; the 'exit' command is then sent to the host.
        If SyntaxEditorMain.Document.SpanIndicatorLayers("Current statement") IsNot Nothing Then
            SyntaxEditorMain.Document.SpanIndicatorLayers("Current statement").Clear()
        End If

        SyntaxEditorMain.Refresh()
        SyntaxEditorMain.Enabled = False
        _parent.RunCommand("exit")
    End Sub

    Private Function HandleError(ByRef ergebnis As EditorVBS.cParsePositionInfo) As Boolean
        On Error Resume Next
        ' A missing With block is accepted silently, and a missing parent object is reported in
        ' the status bar; both return True as handled. Any other error code returns False. The '|'
        ' in the message turns into a space in WriteStatus.
        Select Case ergebnis.ErrorCode
            Case EditorVBS.cParsePositionInfo.errorcodes.no_with_block
                Return True
            Case EditorVBS.cParsePositionInfo.errorcodes.no_parent

                WriteStatus(String.Format("This object is based on another object named ""{0}"".|This object could not be found.", ergebnis.ErrorData))
                Return True

        End Select
        Return False
    End Function

    Public Overrides Sub Cmd_RunScript(ByVal options As run_options, Optional ByVal range As run_range = run_range.all)

        ' Nothing runs until the main form has finished loading.
        If Not GlobalVars._formloaded Then Exit Sub
        Dim suspended As Boolean = False
        Try
            Dim name As String = SyntaxEditorMain.Document.Filename
            ' name and modi start as the document's file name and modified flag, and are changed
            ' below when the run goes through the temporary file.
            Dim modi As Boolean = SyntaxEditorMain.Document.Modified

            'Check if this control  was initiated by quickclick or debug
            Dim qc As Boolean = GlobalData.CheckQuickClick(Me.SyntaxEditorMain)

            ' The file checks only apply to a saved file in a full run that was not started by
            ' quick-click or debug. Partial runs turn into a selection below and go through the
            ' temp file. With the caret at offset 0, "up to here" runs nothing.
            If Not name = "" And Not qc AndAlso range = run_range.all Then
                'sanity check file exists - if not check if file is modified and path of file can be saved
                Dim chksrc As New System.IO.FileInfo(name)
                ' A modified file that is read-only cannot be saved before running, so the run
                ' stops with a message; an unmodified read-only file runs as it is.
                If chksrc.Exists Then
                    If modi Then
                        'Test if user has write permissions for file
                        If chksrc.IsReadOnly Then
                            Dim msg As String = "You are attempting to run:" + vbCrLf + chksrc.FullName + vbCrLf + vbCrLf + "This file has been modified but can’t be saved back to the current path. We need to save it in order to Run it." + vbCrLf + vbCrLf + "File access problem detected. Save the file to another location before running it again."
                            DevComponents.DotNetBar.MessageBoxEx.Show(msg, "Run Scripts", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            Exit Sub
                        End If
                    End If
                Else
                    'test path of file to see if it can be saved
                    Dim di As New System.IO.DirectoryInfo(chksrc.Directory.ToString)
                    ' For a file that does not exist, its folder is tested. Result 0 stops the
                    ' run, 1 stops it only if the document is modified, and 2 lets it go on.
                    Select Case GlobalData.TestPathPermission(di.FullName)
                        'Directory and file were not found - Paths don’t exist
                        Case 0
                            Dim msg As String = "You are attempting to run:" + vbCrLf + chksrc.FullName + vbCrLf + vbCrLf + "Directory does not exist or is inaccessible. Save the file to another location before running it again."
                            DevComponents.DotNetBar.MessageBoxEx.Show(msg, "Run Scripts", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            Exit Sub
                        Case 1  'Directory was empty and file was not found
                            If modi Then
                                Dim msg As String = "You are attempting to run:" + vbCrLf + chksrc.FullName + vbCrLf + vbCrLf + "This file has been modified but can’t be saved back to the current path. We need to save it in order to Run it." + vbCrLf + vbCrLf + "File access problem detected. Save the file to another location before running it again."
                                DevComponents.DotNetBar.MessageBoxEx.Show(msg, "Run Scripts", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                Exit Sub
                            End If
                        Case 2  'Found the directory - Path is OK
                    End Select
                End If
            End If

            ' The error balloon, snippet session, member list and parameter info are closed before
            ' the run starts.
            If ToolTip1.Active Then
                ToolTip1.Hide(SyntaxEditorMain)
            End If
            _skipmodification = False
            If SyntaxEditorMain.IntelliPrompt.CodeSnippets.IsActive Then
                SyntaxEditorMain.IntelliPrompt.CodeSnippets.Cancel()
                SyntaxEditorMain.SelectedView.Selection.Collapse()
            End If
            If SyntaxEditorMain.IntelliPrompt.MemberList.Visible Then
                SyntaxEditorMain.IntelliPrompt.MemberList.Abort()
            End If
            If SyntaxEditorMain.IntelliPrompt.ParameterInfo.Visible Then
                SyntaxEditorMain.IntelliPrompt.ParameterInfo.Hide()
            End If

            If name Is Nothing Then name = ""
            ' Painting is suspended while the selection changes and lines are recoloured;
            ' 'suspended' lets the Catch resume painting if anything throws in between.
            SyntaxEditorMain.SuspendPainting()
            suspended = True

            ' 'Up to here' selects from the document start to the caret, and 'from here' from the
            ' caret to the end; both then run as selection runs. With the caret at offset 250, 'up
            ' to here' selects 0 to 250.
            If range = run_range.toPosition Then
                If SyntaxEditorMain.Caret.Offset = 0 Then
                    SyntaxEditorMain.ResumePainting()
                    Exit Sub
                End If
                Dim txtr As New TextRange(0, SyntaxEditorMain.Caret.Offset)
                SyntaxEditorMain.SelectedView.Selection.SelectRange(txtr)
            ElseIf range = run_range.fromPosition Then
                Dim txtr As New TextRange(SyntaxEditorMain.Caret.Offset, SyntaxEditorMain.Document.Length)
                SyntaxEditorMain.SelectedView.Selection.SelectRange(txtr)
            End If

            ' Unsaved documents, selection runs and .snippet files run from _mytempname instead of
            ' their own file. The real file name and modified flag are kept here, and
            ' _ResetRunButtons puts them back once execution ends.
            If name = "" Or SyntaxEditorMain.SelectedView.SelectedText <> "" Or name.ToLower.EndsWith(".snippet") Then
                name = _mytempname
                _isOldFileName = SyntaxEditorMain.Document.Filename
                _ismodifiedscript = SyntaxEditorMain.Document.Modified
                _iscopyscript = True
                SyntaxEditorMain.Document.Filename = name

                ' modi is forced True so the block below writes the temporary file.
                modi = True
            End If

            If modi Then

                ' For a selection, the temp file gets one 'REM discarded' line for each line above
                ' the selection, so line numbers reported by the run match the editor. A selection
                ' starting on line index 3 is preceded by three REM lines and so also starts on
                ' line index 3.
                If Not SyntaxEditorMain.SelectedView.SelectedText = "" Then
                    Dim myWriter4 As TextWriter
                    myWriter4 = New StreamWriter(name, False, GlobalData.DetectEncoding(name))
                    For y As Integer = 0 To SyntaxEditorMain.SelectedView.Selection.StartDocumentPosition.Line - 1
                        myWriter4.WriteLine("REM discarded")
                    Next
                    myWriter4.Write(SyntaxEditorMain.SelectedView.SelectedText)
                    myWriter4.Close()

                    'When in Select Run enable only selected lines as runnable lines
                    Dim startpos As Integer = SyntaxEditorMain.SelectedView.Selection.StartDocumentPosition.Line
                    Dim endpos As Integer = SyntaxEditorMain.SelectedView.Selection.EndDocumentPosition.Line


                    ' ReDim with Count as the upper bound gives Count+1 slots, enough for every
                    ' line index. Lines outside the selection are greyed with a red margin mark
                    ' and lines inside get a green one; the old mark colours are saved for
                    ' _ResetRunButtons.
                    ReDim _linecolors(SyntaxEditorMain.Document.Lines.Count)
                    For Each line As ActiproSoftware.SyntaxEditor.DocumentLine In SyntaxEditorMain.Document.Lines
                        If line.Index < startpos Or line.Index > endpos Then
                            line.BackColor = Color.LightGray
                            _linecolors(line.Index) = line.SelectionMarginMarkColor
                            line.SelectionMarginMarkColor = Color.Red
                        Else
                            _linecolors(line.Index) = line.SelectionMarginMarkColor
                            line.SelectionMarginMarkColor = Color.LightGreen
                        End If
                    Next
                    SyntaxEditorMain.SelectedView.Selection.Collapse()
                    _isSelectionRun = True
                Else
                    ' A full run saves the whole document to name, which is the temporary file for
                    ' unsaved or snippet documents. Only a save to the document's own file clears
                    ' Modified, so after a temp-file run the document still counts as modified.
                    _isSelectionRun = False
                    SyntaxEditorMain.Document.SaveFile(name, Encoding)
                    If Not _iscopyscript Then
                        SyntaxEditorMain.Document.Modified = False
                        modi = False
                    End If


                End If
            End If
            SyntaxEditorMain.SelectedView.Selection.Collapse()
            SyntaxEditorMain.ResumePainting()
            suspended = False
            ' debugShouldExit is reset for the new run before the run controls are refreshed.
            PlusHost.main.debugShouldExit = False
            ShowRunControls()
            ' A non-empty argument string gets a leading space, so with arguments 'a b' the
            ' command ends in the name, two spaces and 'a b'.
            Dim args As String = _txtArgument
            If _txtArgument <> "" Then
                args = " " & _txtArgument
            End If
            Try
                ' rc is set in ShowMenu; if selecting the Execution tab fails, the error is logged
                ' and the run still starts.
                rc.SelectedRibbonTabItem = Me.Execution.RibbonTabItem
            Catch ex As Exception
                CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
            End Try

            ' A path containing spaces is run as & '<path>' with single quotes doubled, so C:\My
            ' Files\x.bat becomes & 'C:\My Files\x.bat'; other paths are passed bare.
            If name.Contains(" ") Then
                _parent.RunCommand("& '" & name.Replace("'", "''") & "' " & args)
            Else
                _parent.RunCommand(name & " " & args)
            End If

        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
            If suspended Then SyntaxEditorMain.ResumePainting()
        End Try
    End Sub
    Private Sub ShowRunControls()
        _parent.Master.ct.UpdateColorTable()
    End Sub

    Private Sub FindNextBreakpoint()
        ' Moves the caret to the next span indicator in the 'Breakpoint' layer and scrolls it into
        ' view. A missing layer and no further breakpoint both show 'No Breakpoints found'.
        Dim spi As SpanIndicatorLayer = SyntaxEditorMain.Document.SpanIndicatorLayers.Item("Breakpoint")
        If spi Is Nothing Then
            DevComponents.DotNetBar.MessageBoxEx.Show("No Breakpoints found", "Batch File", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If
        Dim fni As SpanIndicator = SyntaxEditorMain.SelectedView.FindNextSpanIndicator(spi, "Breakpoint")
        If Not fni Is Nothing Then
            SyntaxEditorMain.SelectedView.EnsureVisible(fni.TextRange.StartOffset, True)
            SyntaxEditorMain.Caret.Offset = fni.TextRange.StartOffset
        Else
            DevComponents.DotNetBar.MessageBoxEx.Show("No Breakpoints found", "Batch File", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End If
    End Sub

    ''' <summary>
    ''' Toggles a breakpoint on the caret's line; empty lines never get one. The indicator spans the
    ''' whole line in the 'Breakpoint' layer with priority 200, while PRV_ShowBusy uses 300 for the
    ''' current statement.
    ''' </summary>
    <DoNotObfuscate()>
    Private Sub ToggleBreakpoint()
        If SyntaxEditorMain.SelectedView.CurrentDocumentLine.SpanIndicators.Contains("Breakpoint") Then
            SyntaxEditorMain.SelectedView.CurrentDocumentLine.SpanIndicators.Clear("Breakpoint")
        Else
            Dim len As Integer = SyntaxEditorMain.SelectedView.CurrentDocumentLine.Text.Length
            If len > 0 Then
                Dim line As ActiproSoftware.SyntaxEditor.DocumentLine = SyntaxEditorMain.Document.Lines(SyntaxEditorMain.Caret.DocumentPosition.Line)
                AddSpanIndicator("Breakpoint", 200, New CustomBreakpointSpanIndicator, New ActiproSoftware.SyntaxEditor.TextRange(line.StartOffset, line.EndOffset))
            End If
        End If
    End Sub
    ''' <summary>
    ''' Same toggle for a given line index, used by margin clicks; -1 and indexes past the last line
    ''' are ignored.
    ''' </summary>
    Private Sub ToggleBreakpoint(ByVal line As Integer)
        If line = -1 Then Exit Sub
        If line > SyntaxEditorMain.Document.Lines.Count - 1 Then Exit Sub
        If SyntaxEditorMain.Document.Lines(line).SpanIndicators.Contains("Breakpoint") Then
            SyntaxEditorMain.Document.Lines(line).SpanIndicators.Clear("Breakpoint")
        Else
            Dim len As Integer = SyntaxEditorMain.Document.Lines(line).Text.Length
            If len > 0 Then
                Dim lin As ActiproSoftware.SyntaxEditor.DocumentLine = SyntaxEditorMain.Document.Lines(line)
                AddSpanIndicator("Breakpoint", 200, New CustomBreakpointSpanIndicator, New ActiproSoftware.SyntaxEditor.TextRange(lin.StartOffset, lin.EndOffset))
            End If
        End If
    End Sub

    ''' <summary>
    ''' Clears only the breakpoint layer and keeps the other span indicator layers; returns early
    ''' when the document has no layers.
    ''' </summary>
    <DoNotObfuscate()>
    Private Sub ClearIndicators()

        If Not SyntaxEditorMain.Document.SpanIndicatorLayers.Count > 0 Then Exit Sub
        If Not SyntaxEditorMain.Document.SpanIndicatorLayers.Item("Breakpoint") Is Nothing Then SyntaxEditorMain.Document.SpanIndicatorLayers.Item("Breakpoint").Clear()

    End Sub

    ''' <summary>
    ''' Returns the file's whole text, or an empty string when the file is missing or cannot be
    ''' read, so callers cannot tell an empty file from a failure.
    ''' </summary>
    Private Function ReadTextFile(ByVal path As String) As String
        If Not File.Exists(path) Then Return ""
        Try
            Dim sr As New StreamReader(path)
            Dim newstring As String = sr.ReadToEnd
            sr.Close()
            Return newstring
        Catch ex As Exception
            Return ""
        End Try

    End Function

    Friend Overrides Function GetDocType() As String
        ' A file name ending in '.snippet' in any letter case reports '.snippet'; everything else,
        ' including unnamed documents, reports '.bat'.
        If SyntaxEditorMain.Document.Filename IsNot Nothing AndAlso SyntaxEditorMain.Document.Filename.ToLower.EndsWith(".snippet") Then
            Return ".snippet"
        End If

        Return ".bat"
    End Function

    ''' <summary>
    ''' Inserts a line break after the first space once more than 80 characters have been added
    ''' since the last break. For a 200-character message with a space every tenth character, the
    ''' breaks come after characters 90 and 180. Text without spaces is never broken.
    ''' </summary>
    Private Function ShortenTip(ByVal text As String) As String
        Dim sb As New StringBuilder
        Dim check As Integer = 0
        Dim c As Char
        For j As Integer = 0 To text.Length - 1
            c = text.Substring(j, 1)
            sb.Append(c)
            check += 1
            If (c = " " And check > 80) Then
                check = 0
                sb.Append(vbCrLf)
            End If
        Next
        Return sb.ToString
    End Function


    ''' <summary>
    ''' Reads tokens backwards from the token at offset and returns the first one with the given ID.
    ''' A token starting at offset 0 ends the search without being tested, so Nothing is returned
    ''' for it as well as for no match.
    ''' </summary>
    Private Function FindTokenReverse(ByVal offset As Integer, ByVal token As Integer) As TokenBase
        '  Locate the last token at offset.
        Dim s As ActiproSoftware.SyntaxEditor.TokenStream = SyntaxEditorMain.Document.GetTokenStream(SyntaxEditorMain.Document.GetTextStream(offset).Token)
        Do
            Dim retoken As ActiproSoftware.SyntaxEditor.TokenBase = CType(s.ReadReverse, ActiproSoftware.SyntaxEditor.TokenBase)
            If retoken.StartOffset > 0 Then
                If retoken.ID = token Then
                    Return retoken
                End If
            Else
                Exit Do
            End If
        Loop
        Return Nothing
    End Function

    Public Overrides Sub FormatDocument()

        Try
            ' The caret's token and the caret's distance from that token's start are recorded,
            ' along with the caret line's distance from the top of the view, so both can be
            ' rebuilt after formatting moves text.
            GlobalVars.keytoken = SyntaxEditorMain.SelectedView.GetCurrentToken
            Dim sameoffset = SyntaxEditorMain.Caret.Offset - GlobalVars.keytoken.StartOffset

            Dim currentline As Integer = SyntaxEditorMain.SelectedView.CurrentDisplayLine.Index
            Dim first As Integer = SyntaxEditorMain.SelectedView.FirstVisibleDisplayLineIndex
            Dim cline As Integer = currentline - first
            SyntaxEditorMain.SuspendPainting()
            SyntaxEditorMain.Document.Language.FormatDocument(SyntaxEditorMain.Document)
            ' At the document end, the token's new offset is the new document length; in every
            ' other case GlobalVars.keytokenoffset must already hold the token's offset after
            ' formatting.
            If GlobalVars.keytoken.Key.ToLower = "documentendtoken" Then
                Try
                    GlobalVars.keytokenoffset = SyntaxEditorMain.Document.Length
                Catch ex As Exception
                    CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
                End Try
            End If

            SyntaxEditorMain.Caret.Offset = GlobalVars.keytokenoffset + sameoffset
            currentline = SyntaxEditorMain.Document.Lines.IndexOf(GlobalVars.keytokenoffset)
            cline = currentline - cline
            If cline < 0 Then cline = 0
            SyntaxEditorMain.SelectedView.FirstVisibleDisplayLineIndex = cline
            SyntaxEditorMain.ResumePainting()
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        End Try
    End Sub
    Private Sub AddComments()
        Try
            ' Prefixes the selected lines with 'REM '; an error is logged instead of raised.
            SyntaxEditorMain.SelectedView.CommentLines("REM ")
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        End Try
    End Sub

    Private Sub RemoveComments()
        Try
            ' Same caret and scroll restore as FormatDocument, around RemoveCommentsNow, which
            ' sets GlobalVars.keytokenoffset while it rebuilds the text.
            GlobalVars.keytoken = SyntaxEditorMain.SelectedView.GetCurrentToken
            Dim sameoffset = SyntaxEditorMain.Caret.Offset - GlobalVars.keytoken.StartOffset

            Dim currentline As Integer = SyntaxEditorMain.SelectedView.CurrentDisplayLine.Index
            Dim first As Integer = SyntaxEditorMain.SelectedView.FirstVisibleDisplayLineIndex
            Dim cline As Integer = currentline - first
            SyntaxEditorMain.SuspendPainting()
            RemoveCommentsNow()

            If GlobalVars.keytoken.Key.ToLower = "documentendtoken" Then
                Try
                    GlobalVars.keytokenoffset = SyntaxEditorMain.Document.Length
                Catch ex As Exception
                    CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
                End Try
            End If

            SyntaxEditorMain.Caret.Offset = GlobalVars.keytokenoffset + sameoffset
            currentline = SyntaxEditorMain.Document.Lines.IndexOf(GlobalVars.keytokenoffset)
            cline = currentline - cline
            If cline < 0 Then cline = 0
            SyntaxEditorMain.SelectedView.FirstVisibleDisplayLineIndex = cline
            SyntaxEditorMain.ResumePainting()

        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        End Try
    End Sub

    Private Sub RemoveCommentsNow()
        ' Rebuilds the selection, or the whole document when nothing is selected, from its tokens
        ' and replaces it in one edit. Tokens with ID 18, 19 or 20 are dropped; ID 2 tokens become
        ' a line break unless their key contains 'xmlcomment', in which case nothing is added. All
        ' other tokens are copied as written.
        Dim scanRange As TextRange
        If SyntaxEditorMain.SelectedView.SelectedText <> "" Then
            scanRange = SyntaxEditorMain.SelectedView.Selection.TextRange
        Else
            scanRange = New TextRange(0, SyntaxEditorMain.Document.Length)
        End If

        Dim token As ActiproSoftware.SyntaxEditor.TokenStream = SyntaxEditorMain.Document.GetTokenStream(SyntaxEditorMain.Document.GetTextStream(scanRange.StartOffset).Token)
        Dim stringBuilder As New System.Text.StringBuilder()
        Dim tabcount As Integer = 0
        Dim m As Boolean = True

        Do While True
            Dim current As ActiproSoftware.SyntaxEditor.TokenBase = CType(token.Read(), ActiproSoftware.SyntaxEditor.TokenBase)
            ' When the caret's token is reached, its new offset is the length of the text built so
            ' far, with carriage returns removed, counted from the start of the scanned range.
            If current Is GlobalVars.keytoken Then
                GlobalVars.keytokenoffset = stringBuilder.ToString.Replace(ControlChars.Cr, "").Length
            End If

            ' A token ending past the range stops the scan before that token is copied; the
            ' document end stops it too.
            If (current.EndOffset > scanRange.EndOffset) Then
                Exit Do
            End If

            Select Case (current.ID)
                Case 18, 19, 20
                    Exit Select
                Case 2
                    'Do nothing if it is an xml comment token
                    If Not current.Key.ToLower.Contains("xmlcomment") Then
                        stringBuilder.AppendLine()
                    End If
                    Exit Select
                Case Else
                    If m Then
                        m = False
                        stringBuilder.Append(ControlChars.Tab, tabcount)
                    End If
                    stringBuilder.Append(SyntaxEditorMain.Document.GetTokenText(CType(current, ActiproSoftware.SyntaxEditor.IToken)))
                    Exit Select
            End Select
            If token.IsDocumentEnd Then
                Exit Do
            End If
        Loop
        SyntaxEditorMain.Document.ReplaceText(DocumentModificationType.Insert, scanRange, stringBuilder.ToString, DocumentModificationOptions.CheckReadOnly)
    End Sub

    Private Sub PreserveNodeStatus()
        ' Records the lower-cased text of each collapsed node under the root, and nodes with equal
        ' text share one entry. After the first collapsed node, On Error GoTo 0 ends the Resume
        ' Next handling for the rest of the loop.
        On Error Resume Next
        _nodeStatus.Clear()
        Dim node As ActiproSoftware.SyntaxEditor.OutliningNode

        For Each node In SyntaxEditorMain.Document.Outlining.RootNode
            If Not node.Expanded Then
                If Not _nodeStatus.ContainsKey(node.Text.ToLower) Then
                    _nodeStatus.Add(node.Text.ToLower, True)
                End If
                On Error GoTo 0
            End If

        Next

    End Sub

    Private Sub ResetNodeStatus()
        ' Collapses each node under the root whose lower-cased text PreserveNodeStatus recorded,
        ' then clears the record, so each preserve serves one reset. Errors are ignored.
        On Error Resume Next
        Dim node As ActiproSoftware.SyntaxEditor.OutliningNode
        For Each node In SyntaxEditorMain.Document.Outlining.RootNode
            If _nodeStatus.ContainsKey(node.Text.ToLower) Then node.Expanded = False
        Next
        _nodeStatus.Clear()
    End Sub


    Friend Overrides Function GetIcon() As Image
        ' Snippet documents use the 'snippetfile' image from the member list images; otherwise the
        ' locked icon is shown when _readonly is set.
        If SyntaxEditorMain.Document.Filename IsNot Nothing AndAlso SyntaxEditorMain.Document.Filename.ToLower.EndsWith(".snippet") Then
            Return ImageListMemberList.Images.Item("snippetfile")
        End If
        If _readonly Then
            Return My.Resources.Resources.batchicon_locked
        End If

        Return My.Resources.Resources.batchicon
    End Function
    <DoNotObfuscate()>
    Friend Function isDirty() As Boolean
        Return SyntaxEditorMain.Document.Modified
    End Function
    ''' <summary>
    ''' Reading this property changes state. With _haltOnNextStep at 1, it halts at once if the busy
    ''' state is shown; otherwise it moves to 2 and returns False, so the next read halts. At 2 it
    ''' halts and resets to 0. Every other path returns False, the Boolean default.
    ''' </summary>
    <DoNotObfuscate()>
    Friend ReadOnly Property isPausedStep() As Boolean
        Get
            'return true to halt script execution
            If _haltOnNextStep = 1 Then
                If _doShowBusy Then
                    _haltOnNextStep = 0
                    Return True
                Else
                    _haltOnNextStep = 2
                End If
            ElseIf _haltOnNextStep = 2 Then
                _haltOnNextStep = 0
                Return True
            End If
        End Get

    End Property
    <DoNotObfuscate()>
    Friend Function GetDocumentText() As String
        Return SyntaxEditorMain.Document.Text
    End Function
    ''' <summary>
    ''' Returns the text of the line at index, or an empty string for indexes past the last line; an
    ''' error such as a negative index is swallowed and gives Nothing.
    ''' </summary>
    <DoNotObfuscate()>
    Friend Function GetDocumentLineText(ByVal index As Integer) As String
        If index >= SyntaxEditorMain.Document.Lines.Count Then Return ""
        On Error Resume Next
        Return SyntaxEditorMain.Document.Lines.Item(index).Text
    End Function
    <DoNotObfuscate()>
    Friend Function isBreakpointLine(ByVal index As Integer) As Boolean
        'return true to set breakpoint on current line
        If index = _toCursor Then
            _toCursor = -1
            Return True
        Else
            If _stepover > -1 Then
                If index >= _stepover Then
                    _stepover = -1
                    GlobalVars._stepOut = False
                    Return True
                End If
            End If
        End If
        Return SyntaxEditorMain.Document.Lines.Item(index).SpanIndicators.Contains("Breakpoint")
    End Function
    ''' <summary>
    ''' Returns the start offset of the line at index. An index above Count returns 0, and an index
    ''' equal to Count, or a negative one, fails under Resume Next and also returns 0, so 0 does not
    ''' tell a bad index from the first line.
    ''' </summary>
    <DoNotObfuscate()>
    Friend Function GetLineOffset(ByVal index As Integer) As Integer
        If index > SyntaxEditorMain.Document.Lines.Count Then Return 0
        On Error Resume Next
        Return SyntaxEditorMain.Document.Lines.Item(index).StartOffset
    End Function

    Public Overloads Sub OpenFile(ByVal path As String)
        _parent.OpenFile(path)
    End Sub
    ''' <summary>
    ''' Shaped as a member filter: it matches a member whose Name equals objSearch.ToString(),
    ''' comparing case-sensitively.
    ''' </summary>
    Public Shared Function DelegateToSearchCriteria(ByVal objMemberInfo As System.Reflection.MemberInfo, ByVal objSearch As Object) As Boolean

        If (objMemberInfo.Name.ToString() = objSearch.ToString()) Then
            Return True
        Else
            Return False
        End If

    End Function


    ''' <summary>
    ''' Comment and uncomment use 'REM ' with its trailing space as the line prefix.
    ''' </summary>
    Public Overrides Sub CommentLine()
        Try
            SyntaxEditorMain.SelectedView.CommentLines("REM ")
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        End Try

    End Sub

    Public Overrides Sub UncommentLine()
        Try
            SyntaxEditorMain.SelectedView.UncommentLines("REM ")
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        End Try
    End Sub

    Private Sub ButtonItemRun_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonItemRun.Click
        Cmd_RunScript(run_options.normal)
    End Sub

    Private Sub ButtonItemCancelExecution_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonItemCancelExecution.Click
        cancelExecution()
    End Sub

    ''' <summary>
    ''' Switches the Run button image and stores the ScriptDotSource setting as True;
    ''' ButtonItem19_Click stores False with the normal image.
    ''' </summary>
    Private Sub ButtonItem10_Click_1(ByVal sender As Object, ByVal e As System.EventArgs)
        ButtonItemRun.Image = My.Resources.Resources.media_play_global_32
        UserSettingValues.SetUserSettingBoolean(UserSettingValues.settingprops.ScriptDotSource, True)
    End Sub

    Private Sub ButtonItem19_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ButtonItemRun.Image = My.Resources.Resources.media_play_32
        UserSettingValues.SetUserSettingBoolean(UserSettingValues.settingprops.ScriptDotSource, False)
    End Sub

    Private Sub ButtonItem7_Click(sender As Object, e As EventArgs)
        FindNextBreakpoint()

    End Sub

    ''' <summary>
    ''' OK with non-blank text leaves the arguments set: Delete and Edit enabled, New disabled.
    ''' Blank text, a cancelled dialog or a failure reading the box returns the buttons to the
    ''' no-argument state.
    ''' </summary>
    Private Sub ButtonArgumentsNew_Click(sender As Object, e As EventArgs) Handles ButtonArgumentsNew.Click
        Using ArgumentInputBox As New FormInputBox("Enter arguments you want to submit", "Arguments", "")
        ArgumentInputBox.ShowDialog()
        If ArgumentInputBox.DialogResult = Windows.Forms.DialogResult.OK Then
            _txtArgument = ""
            Try
                _txtArgument = ArgumentInputBox.TextBoxInput.Text
            Catch ex As System.Exception
                ButtonArgumentsDelete.Enabled = False
                ButtonArgumentsEdit.Enabled = False
                ButtonArgumentsNew.Enabled = True
                Exit Sub
            End Try

            If _txtArgument.Trim <> "" Then
                ButtonArgumentsDelete.Enabled = True
                ButtonArgumentsEdit.Enabled = True
                ButtonArgumentsNew.Enabled = False
            Else
                ButtonArgumentsDelete.Enabled = False
                ButtonArgumentsEdit.Enabled = False
                ButtonArgumentsNew.Enabled = True

            End If
        Else
            ButtonArgumentsDelete.Enabled = False
            ButtonArgumentsEdit.Enabled = False
            ButtonArgumentsNew.Enabled = True

        End If

        End Using
    End Sub

    ''' <summary>
    ''' Edit keeps the old arguments when the dialog is cancelled, so the buttons stay in the
    ''' arguments-set state; OK applies the same blank test as New.
    ''' </summary>
    Private Sub ButtonArgumentsEdit_Click(sender As Object, e As EventArgs) Handles ButtonArgumentsEdit.Click
        Using ArgumentInputBox As New FormInputBox("Enter arguments you want to submit", "Arguments", _txtArgument)
        ArgumentInputBox.ShowDialog()
        If ArgumentInputBox.DialogResult = Windows.Forms.DialogResult.OK Then

            Try
                _txtArgument = ArgumentInputBox.TextBoxInput.Text
            Catch ex As System.Exception
                ButtonArgumentsDelete.Enabled = False
                ButtonArgumentsEdit.Enabled = False
                ButtonArgumentsNew.Enabled = True
                Exit Sub
            End Try
            If _txtArgument.Trim <> "" Then
                ButtonArgumentsDelete.Enabled = True
                ButtonArgumentsEdit.Enabled = True
                ButtonArgumentsNew.Enabled = False
            Else
                ButtonArgumentsDelete.Enabled = False
                ButtonArgumentsEdit.Enabled = False
                ButtonArgumentsNew.Enabled = True

            End If
        Else
            ButtonArgumentsDelete.Enabled = True
            ButtonArgumentsEdit.Enabled = True
            ButtonArgumentsNew.Enabled = False

        End If

        End Using
    End Sub

    Private Sub ButtonArgumentsDelete_Click(sender As Object, e As EventArgs) Handles ButtonArgumentsDelete.Click
        ' Clears the arguments so the next run passes none, and leaves only New enabled.
        _txtArgument = ""
        ButtonArgumentsDelete.Enabled = False
        ButtonArgumentsEdit.Enabled = False
        ButtonArgumentsNew.Enabled = True


    End Sub

    Private Sub ButtonItem20_Click_1(sender As Object, e As EventArgs)
        FormatDocument()
    End Sub

    Private Sub BlockCommentToolStripMenuItem_Click(sender As Object, e As EventArgs)
        AddComments()
    End Sub

    Private Sub AutoformatToolStripMenuItem_Click(sender As Object, e As EventArgs)
        FormatDocument()
    End Sub

    Private Sub ButtonRemoveComments_Click(sender As Object, e As EventArgs)
        RemoveComments()
    End Sub

    Private Sub DdToolStripMenuItem_Click(sender As Object, e As EventArgs)
        SyntaxEditorMain.SelectedView.CopyAndAppendToClipboard()

    End Sub

    Private Sub RunToolStripMenuItem_Click(sender As Object, e As EventArgs)
        ' Print preview titled with the file name in lower case, or the untitled text for unnamed
        ' documents, plus the current date and time. Margin, whitespace and wrap settings are
        ' copied from the editor; outlining glyphs are printed and collapsed nodes stay collapsed.
        Dim ps As ActiproSoftware.SyntaxEditor.PrintSettings = SyntaxEditorMain.PrintSettings
        If SyntaxEditorMain.Document.Filename Is Nothing Then
            ps.DocumentTitle = My.Resources.Messages.Untitled & " - " & DateTime.Now.ToLongDateString & " " & My.Resources.Messages.txtPrint1 & " " & System.DateTime.Now.ToLongTimeString & ControlChars.CrLf & "visit http://www.scripting-hub.example"
        Else
            ps.DocumentTitle = System.IO.Path.GetFileName(SyntaxEditorMain.Document.Filename).ToLower & " " & My.Resources.Messages.txtPrint1 & " " & DateTime.Now.ToLongDateString & " " & System.DateTime.Now.ToLongTimeString & ControlChars.CrLf & "visit http://www.scripting-hub.example"

        End If

        ps.LineNumberMarginVisible = SyntaxEditorMain.LineNumberMarginVisible
        ps.WhitespaceLineEndsVisible = SyntaxEditorMain.WhitespaceLineEndsVisible
        ps.WhitespaceTabsVisible = SyntaxEditorMain.WhitespaceTabsVisible
        ps.WordWrapGlyphVisible = SyntaxEditorMain.WordWrapGlyphVisible
        ps.WordWrap = SyntaxEditorMain.WordWrap
        ps.OutliningIndicatorsVisible = True
        ps.ExpandOutliningNodes = False
        ps = Nothing
        SyntaxEditorMain.PrintPreview()
    End Sub

    Private Sub AllToolStripMenuItem_Click(sender As Object, e As EventArgs)
        ' Collapsing the selection first makes this a full run even if text was selected;
        ' TimerFocusEditor is started afterwards.
        SyntaxEditorMain.SelectedView.Selection.Collapse()
        Cmd_RunScript(run_options.normal)
        TimerFocusEditor.Enabled = True

    End Sub

    Private Sub SelectionToolStripMenuItem_Click(sender As Object, e As EventArgs)
        ' A selection run needs selected text; without it, a warning is shown and nothing runs.
        If SyntaxEditorMain.SelectedView.SelectedText = "" Then
            DevComponents.DotNetBar.MessageBoxEx.Show("You did not select code to execute.", "No Selection", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Else
            Cmd_RunScript(run_options.normal)
        End If


    End Sub

    Private Sub UpToHereToolStripMenuItem_Click(sender As Object, e As EventArgs)
        ' Runs from the document start to the caret, and FromHere from the caret to the end;
        ' Cmd_RunScript turns each range into a selection.
        Cmd_RunScript(run_options.normal, run_range.toPosition)
    End Sub

    Private Sub FromHereToolStripMenuItem_Click(sender As Object, e As EventArgs)
        Cmd_RunScript(run_options.normal, run_range.fromPosition)
    End Sub

    Private Sub ButtonItemRunConsole_CheckedChanged(sender As Object, e As EventArgs)

    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs)
        SyntaxEditorMain.IntelliPrompt.CodeSnippets.Cancel()

    End Sub

    Private Sub UncommentToolStripMenuItem_Click(sender As Object, e As EventArgs)
        SyntaxEditorMain.SelectedView.UncommentLines("REM ")
    End Sub

    Private Sub RichTextBox1_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If e.Button = Windows.Forms.MouseButtons.Left Then
            _parent.BringToFront()
        End If
    End Sub

    Private Sub CopyAsHTMLSourceToolStripMenuItem_Click(sender As Object, e As EventArgs)

        ' Replaces the clipboard contents with the document as HTML using inline styles.
        Clipboard.Clear()
        Clipboard.SetText(SyntaxEditorMain.Document.GetTextAsHtml(ActiproSoftware.SyntaxEditor.HtmlExportType.InlineStyle))
    End Sub

    Private Sub RibbonBar2_DialogLauncherMouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs)
        dlgDebugOptions.ShowDialog()

    End Sub

    Private Sub ButtonItem14_Click_1(sender As Object, e As EventArgs) Handles ButtonItemAddComment.Click
        Try
            SyntaxEditorMain.SelectedView.CommentLines("REM ")
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        End Try

    End Sub

    Private Sub ButtonItem20_Click_4(sender As Object, e As EventArgs) Handles ButtonItemRemoveComment.Click
        Try
            SyntaxEditorMain.SelectedView.UncommentLines("REM ")
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        End Try

    End Sub
    <DoNotObfuscate()>
    Friend Sub ShowBusy()
        ' Queues PRV_ShowBusy on the UI thread without waiting for it.
        Me.BeginInvoke(New _ShowBusy(AddressOf PRV_ShowBusy))
    End Sub
    Private Sub PRV_ShowBusy()
        ' _doShowBusy makes the swap happen once per busy state, and it is set even when no
        ' current-statement layer exists. The first indicator in 'Current statement' is replaced
        ' by a busy indicator with priority 300 over the same range, and the view scrolls to it.
        ' An empty layer throws on Item(0), which is ignored.
        If _doShowBusy Then Exit Sub
        _doShowBusy = True

        If SyntaxEditorMain.Document.SpanIndicatorLayers.Item("Current statement") Is Nothing Then Exit Sub
        Try
            Dim tri As TextRange
            Dim spi As SpanIndicator

            spi = SyntaxEditorMain.Document.SpanIndicatorLayers.Item("Current statement").Item(0)
            tri = spi.TextRange
            SyntaxEditorMain.Document.SpanIndicatorLayers.Item("Current statement").Clear()
            AddSpanIndicator("Current statement", 300, New CustomSpanIndicatorBusy, tri)
            SyntaxEditorMain.SelectedView.EnsureVisible(tri.StartOffset, False)
        Catch ex As Exception 'Do nothing - No spanindicator exists

        End Try

    End Sub
    <DoNotObfuscate()>
    Friend Sub ButtonState_Suspend()
        ' Queued on the UI thread. The suspended state clears any run-to-cursor target, keeps Run
        ' disabled and Cancel enabled, and shows the status in red. It also re-enables the editor
        ' that StepOut disabled and gives it focus.
        Me.BeginInvoke(New _ButtonState_Suspend(AddressOf PRV_ButtonState_Suspend))
    End Sub
    Public Sub PRV_ButtonState_Suspend()

        _toCursor = -1

        With Me

            .ButtonItemRun.Enabled = False
            .ButtonItemCancelExecution.Enabled = True
        End With

        WriteStatus(My.Resources.Messages.debugStatus4, 2)
        SyntaxEditorMain.Enabled = True
        SyntaxEditorMain.Focus()
    End Sub
    <DoNotObfuscate()>
    Friend Sub ButtonState_Step()
        ' Skips disposed controls. BeginInvoke failures, such as on a control without a window
        ' handle, are logged instead of thrown.
        If Me Is Nothing OrElse Me.IsDisposed Then Exit Sub
        Try
            Me.BeginInvoke(New _ButtonState_Step(AddressOf PRV_ButtonState_Step))
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        End Try

    End Sub
    Public Sub PRV_ButtonState_Step()
        With Me
            .ButtonItemRun.Enabled = False
            .ButtonItemCancelExecution.Enabled = True

            ' Entering a step runs the syntax check, writes the step status in green and marks the
            ' debug state active.
            DoSyntaxCheck(True)
            Dim s As String = ""

            WriteStatus(My.Resources.Messages.debugStatus2 & s, 3)
        End With
        PlusHost.main.debugState = PlusHost.main.Enumdebugstate.active

    End Sub
    Public Sub PRV_ButtonState_StepNoDebug()

        With Me

            .ButtonItemRun.Enabled = False
            .ButtonItemCancelExecution.Enabled = True
        End With

    End Sub

    Public Sub _ResetRunButtons()
        ' Can be called from any thread; it re-invokes itself synchronously on the UI thread. It
        ' sets the Run buttons back to idle and undoes a selection run's colours from _linecolors,
        ' logging any per-line failure. It also re-enables the editor, restores the real file name
        ' after a temp-file run, clears the active IDE and debug control, and runs the syntax
        ' check again.
        If Me.InvokeRequired Then
            Me.Invoke(New __ResetRunButtons(AddressOf _ResetRunButtons))
        Else
            _toCursor = -1
            With Me
                .ButtonItemRun.Enabled = True
                .ButtonItemCancelExecution.Enabled = False
            End With
            If _isSelectionRun Then
                'When selection run is completed then restore colors on selection marks
                For Each line As ActiproSoftware.SyntaxEditor.DocumentLine In SyntaxEditorMain.Document.Lines
                    line.BackColor = Nothing
                    Try
                        line.SelectionMarginMarkColor = _linecolors(line.Index)
                    Catch ex As Exception
                        CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
                    End Try
                Next
                _isSelectionRun = False
            End If

            SyntaxEditorMain.Enabled = True
            _skipmodification = False
            PlusHost.main.activeIDE = Nothing
            If _iscopyscript Then
                _ismodifiedscript = False
                SyntaxEditorMain.Document.Filename = _isOldFileName
                _isOldFileName = ""
                _iscopyscript = False
            End If
            PlusHost.main.debugControl = Nothing
            DoSyntaxCheck(True)
        End If
    End Sub

    Public Sub PRV_ResetAutoStep()
        If _autostep Then _autostep = False
    End Sub

    Private Sub _host_onExecutionEnd() Handles _parent.onExecutionEnd
        _isExecuting = False
        ' When indicators were touched during the run, they are cleared on the UI thread. The
        ' buttons and run state are then reset, and auto-step is switched off through Invoke.
        If _istouched Then
            Me.Invoke(New _ClearIndicatorsInvoke(AddressOf PRV_ClearIndicatorsInvoke))
            _istouched = False
        End If
        _ResetRunButtons()
        Me.Invoke(New _ResetAutoStep(AddressOf PRV_ResetAutoStep))
    End Sub


    Private Sub _host_onExecutionStart() Handles _parent.onExecutionStart
        ' Ignored while _isExecuting is set; otherwise Run is disabled and Cancel enabled on the
        ' UI thread.
        If _isExecuting Then Exit Sub
        Me.Invoke(New _ButtonState_StepNoDebug(AddressOf PRV_ButtonState_StepNoDebug))

    End Sub

    Friend Function isRunning() As Boolean
        Return _isExecuting
    End Function

    Friend Sub cancelExecution()
        ' Releases the host before ending its session.
        _parent.ReleaseHost()
        _parent.ExitSession()
    End Sub
    Friend Overloads Sub WriteStatus(ByVal text As String)
        ' '|' separates parts of a message, as in HandleError's text; it is shown as a space and
        ' the text is written in red.
        text = text.Replace("|", " ")
        WriteStatus(text, 2)
    End Sub

    Friend Overloads Sub WriteStatus(ByVal text As String, ByVal color As Integer, Optional ByVal toolTip As String = "")
        ' Runs on the UI thread, re-invoking itself when needed. With a tooltip argument, text
        ' over 50 characters is cut to 50 plus '...'. Text and colour are stored even without a
        ' parent form, so ShowMenu can show them later. If the label already shows the same text,
        ' nothing changes, not even the colour. Colour 1 is dark blue, 2 red and 3 green; other
        ' values keep the current colour.
        If Me.InvokeRequired Then
            Me.Invoke(New _WriteStatus(AddressOf WriteStatus), text, color, toolTip)
            Exit Sub
        End If
        If toolTip <> "" AndAlso text.Length > 50 Then
            text = text.Substring(0, 50) & "..."
        End If
        _statustext = text
        _statuscolor = color
        Dim t As PSPlusApp = ParentForm
        If t Is Nothing Then Exit Sub
        If t.LabelStatus.Text = text Then
            Exit Sub
        End If
        t.LabelStatus.Text = text
        If color = 1 Then
            t.LabelStatus.ForeColor = Drawing.Color.DarkBlue
        ElseIf color = 2 Then
            t.LabelStatus.ForeColor = Drawing.Color.Red
        ElseIf color = 3 Then
            t.LabelStatus.ForeColor = Drawing.Color.Green
        End If
        t.LabelStatus.Refresh()
    End Sub

    Friend Sub ShowErrTooltip(ByVal message As String, ByVal line As Integer, ByVal offset As Integer, ByVal positionalmessage As String, ByVal errlength As Integer)
        ' Reports an error at a 1-based column offset on a 0-based line. It writes the status in
        ' red, clears any 'syntaxerror' line indicators, shows a new balloon at the character and
        ' draws a squiggle of errlength characters.
        If Me.InvokeRequired Then
            Me.Invoke(New _ShowErrTooltip(AddressOf ShowErrTooltip), message, line, offset, positionalmessage, errlength)
            Exit Sub
        End If

        WriteStatus(message, 2, positionalmessage & ControlChars.CrLf & message)
        Dim rpos As UInt32 = 0
        'Make sure position is extracted as number (from error message)
        Try
            ' rpos is unsigned, so an offset of 0 or less fails the conversion. The column is then
            ' read from the third ':'-separated part of the second line of positionalmessage; if
            ' that also fails, rpos stays 0.
            rpos = offset - 1
        Catch ex As Exception
            Try
                Debug.Write("convert")
                Dim newpos As String = positionalmessage
                rpos = CInt(newpos.Split(ControlChars.Lf)(1).Split(":"c)(2)) - 1
            Catch ex2 As Exception
                CLog.WriteLog("Error :" & ex2.Message & vbCrLf & ex2.Source & vbCrLf & ex2.StackTrace)

            End Try

        End Try

        SyntaxEditorMain.Document.LineIndicators.Clear("syntaxerror")

        Try
            ' For example, offset 8 on a line starting at 100 gives rpos 7 and character offset
            ' 107; the balloon is anchored at the lower right of that character.
            Dim offset2 As Integer = SyntaxEditorMain.Document.Lines(line).StartOffset + rpos
            SyntaxEditorMain.SelectedView.EnsureVisible(offset2, True)
            Dim charBounds As Rectangle = SyntaxEditorMain.SelectedView.GetCharacterBounds(offset2)

            If (ToolTip1.Active) Then
                ToolTip1.Hide(SyntaxEditorMain)
            End If

            ' The tooltip is disposed and recreated for each error with a 'Runtime Error' title.
            ' It is shown once while inactive, then again after activation with an 8000 ms
            ' timeout.
            ToolTip1.Dispose()
            ToolTip1 = New ToolTip
            ToolTip1.Active = False
            ToolTip1.IsBalloon = True
            ToolTip1.ToolTipTitle = "Runtime Error"
            ToolTip1.ToolTipIcon = ToolTipIcon.Error
            ' Long messages are wrapped with ShortenTip before display.
            message = ShortenTip(message)
            ToolTip1.Show(message, SyntaxEditorMain, charBounds.Right, charBounds.Bottom)
            ToolTip1.Active = True
            ToolTip1.Show(message, SyntaxEditorMain, charBounds.Right, charBounds.Bottom, 8000)


        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        End Try

        Try
            AddSquiggleLine(SyntaxEditorMain.Document.Lines(line).StartOffset + rpos, errlength)
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        End Try


    End Sub


    ''' <summary>
    ''' Checks the batch text for a GOTO or CALL to a label the file does not define, and for a block
    ''' opened with "(" at the end of a line that no line starting with ")" closes. The first error
    ''' found is shown with ShowErrTooltip. With omit True an error equal to _lasterrmsg, the one
    ''' shown last, is not shown again; edits and a click on the error line clear _lasterrmsg.
    ''' </summary>
    Private Sub DoSyntaxCheck(ByVal omit As Boolean)
        Try
            ' Line texts are copied into a list once and scanned twice, first for labels and then
            ' for jumps and blocks, so a GOTO may name a label defined further down.
            AddErrorLayer()
            Dim lines As New List(Of String)
            For i As Integer = 0 To SyntaxEditorMain.Document.Lines.Count - 1
                lines.Add(SyntaxEditorMain.Document.Lines(i).Text)
            Next
            ' Labels are lines starting with ":"; "::" starts a comment.
            Dim labels As New Dictionary(Of String, Boolean)
            For Each text As String In lines
                Dim t As String = text.Trim
                If t.StartsWith(":") AndAlso Not t.StartsWith("::") AndAlso t.Length > 1 Then
                    ' The label name is the text after ':' up to the first space or tab,
                    ' lower-cased, so ':Sub1 extra' registers 'sub1'.
                    labels(t.Substring(1).Split(" "c, ControlChars.Tab)(0).ToLower) = True
                End If
            Next
            Dim message As String = ""
            Dim errLine As Integer = -1
            Dim errColumn As Integer = 1
            Dim errLength As Integer = 1
            Dim blocks As New Stack(Of Integer)
            For i As Integer = 0 To lines.Count - 1
                Dim t As String = lines(i).Trim
                Dim lower As String = t.ToLower
                ' Blank lines, label lines and REM comments are skipped before any jump or block
                ' test, so a '(' at the end of a REM line opens no block.
                If t.Length = 0 OrElse t.StartsWith(":") OrElse lower = "rem" OrElse lower.StartsWith("rem ") OrElse lower.StartsWith("@rem ") Then Continue For
                ' A GOTO or CALL target in command position, e.g. "goto end", "if errorlevel 1 goto
                ' fail" or "call :sub arg"; ":eof" is built in.
                Dim m As System.Text.RegularExpressions.Match = System.Text.RegularExpressions.Regex.Match(lines(i), "(?i)(?:^\s*@?|[&|(]\s*|^\s*@?if\s.*\s)(goto\s+:?|call\s+:)([^\s&|()]+)")
                ' Only the first match on a line is checked, and group 2 holds the target: for 'if
                ' errorlevel 1 goto fail' it is 'fail'. Targets containing '%' are skipped because
                ' their value is only known when the batch runs; 'eof' is always accepted.
                If m.Success Then
                    Dim target As String = m.Groups(2).Value.ToLower
                    If target <> "eof" AndAlso Not target.Contains("%") AndAlso Not labels.ContainsKey(target) Then
                        message = "The label '" & m.Groups(2).Value & "' is not defined in this file."
                        errLine = i
                        ' errColumn is 1-based in the untrimmed line: '  goto end' has 'end' at
                        ' index 7, giving column 8 and length 3.
                        errColumn = m.Groups(2).Index + 1
                        errLength = m.Groups(2).Length
                        Exit For
                    End If
                End If
                ' The pop comes before the push, so a line like ') else (' closes one block and
                ' opens another and the count stays balanced; a ')' with nothing open is ignored.
                If t.StartsWith(")") AndAlso blocks.Count > 0 Then blocks.Pop()
                If t.EndsWith("(") Then blocks.Push(i)
            Next
            If errLine < 0 AndAlso blocks.Count > 0 Then
                errLine = blocks.Peek
                message = "The block opened with '(' on this line is not closed with ')'."
                errColumn = lines(errLine).LastIndexOf("(") + 1
            End If
            ' _errmsg is updated on every check, and is empty when the text passes, for the margin
            ' hover tooltip.
            _errmsg = message
            ' A clean check clears the squiggle and _lasterrmsg, so the next error found is shown
            ' even with omit True.
            If errLine < 0 Then
                ClearSquiggleLine()
                _lasterrmsg = ""
                Exit Sub
            End If
            ' With omit, an error equal to the last one shown is skipped, so moving the caret
            ' around an unchanged error does not show the balloon again.
            If omit AndAlso message = _lasterrmsg Then Exit Sub
            _lasterrmsg = message
            ' Passes the 0-based line and 1-based column that ShowErrTooltip expects, plus a 'Line
            ' n, char c' text as the positional message.
            ShowErrTooltip(message, errLine, errColumn, "Line " & (errLine + 1) & ", char " & errColumn, errLength)
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        End Try
    End Sub

End Class
