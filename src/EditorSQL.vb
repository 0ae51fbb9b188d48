' Hosts an editor for SQL scripts inside the main application window. It loads the editor language
' from an XML definition and merges its execution ribbon when shown, removing it again when
' hidden. A syntax check parses the whole document with the ScriptDom SQL parser and fills the
' error list and line indicators; it runs when the control is shown, when the caret leaves an
' edited line, and after a run ends. A run writes the document or the selection to a file and
' passes that file to the parent's RunCommand. When the host raises its execution-end event,
' _ResetRunButtons restores the buttons, the line colors and the original file name. Callers on
' other threads reach the buttons, the status label and the error tooltip through BeginInvoke or
' Invoke delegates.
Imports PSP.Components.EditorSnapin
Imports PSP.Components
Imports System.Runtime.InteropServices
Imports ActiproSoftware.SyntaxEditor
Imports ActiproSoftware.SyntaxEditor.Addons.Dynamic
Imports System.IO
Imports System.Reflection
Imports System.Text
Imports System.Windows.Forms
Imports System.Drawing

Imports PSP.Infrastructure.Debug
Imports ActiproSoftware
Imports PSP.Components.Editor.EditorSQL

Imports Microsoft.Data.Schema.ScriptDom
Imports Microsoft.Data.Schema.ScriptDom.Sql

Partial Class EditorSQL
    Inherits UserControlEditorBase

    ''' <summary>
    ''' Path that Cmd_RunScript puts in place of the document's file name when running untitled
    ''' text, a .snippet file or a selection; it starts empty.
    ''' </summary>
    Friend mytempname As String = "" ' safeFolder & "\temp.sql"


    ''' <summary>
    ''' Set after the first automatic outlining pass has collapsed the code block regions, so later
    ''' passes leave the user's own expand and collapse state alone.
    ''' </summary>
    Friend hasInit As Boolean = False

    ''' <summary>
    ''' Language helper that receives the "tab" and "autocomplete2" triggers from key presses,
    ''' member list closing and tip link clicks.
    ''' </summary>
    Private WithEvents languageHelper As PSLanguage

    ''' <summary>
    ''' While True, DoSyntaxCheck returns at once; KeyDown sets it around the Enter auto-correct
    ''' loop so edits made there do not start a parse.
    ''' </summary>
    Private _blocksyntaxcheck As Boolean = False

    ''' <summary>
    ''' Last status text written, replayed by ShowMenu when the control becomes active again.
    ''' </summary>
    Private _statustext As String = ""

    ''' <summary>
    ''' Color code of the last status: 1 dark blue, 2 red, 3 green; any other value leaves the
    ''' label's color as it was.
    ''' </summary>
    Private _statuscolor As Integer = 0

    ''' <summary>
    ''' Selection margin colors saved by line index before a selection run and put back by
    ''' _ResetRunButtons.
    ''' </summary>
    Private _linecolors() As System.Drawing.Color

    ''' <summary>
    ''' True from the start of a selection run until _ResetRunButtons has restored the line shading.
    ''' </summary>
    Private _isSelectionRun As Boolean
    Private _isExecuting As Boolean

    ''' <summary>
    ''' IntelliPrompt member list cached in Control_Load and passed to every DoTrigger call.
    ''' </summary>
    Private _memberlist As IntelliPromptMemberList

    ''' <summary>
    ''' Message shown in the indicator margin hover tooltip for a syntax error line; DoSyntaxCheck
    ''' empties it at the start of each check.
    ''' </summary>
    Private _errmsg As String = ""

    ''' <summary>
    ''' Ribbon obtained during the first merge in ShowMenu; Cmd_RunScript selects the execution tab
    ''' on it inside a Try, so a run before any merge only logs the failed selection.
    ''' </summary>
    Private rc As DevComponents.DotNetBar.RibbonControl


    ''' <summary>
    ''' Modified flag of the document at the moment a run switched it to the temporary file name.
    ''' </summary>
    Private _ismodifiedscript As Boolean

    ''' <summary>
    ''' Document file name before a run replaced it with mytempname; restored on failure in
    ''' Cmd_RunScript or in _ResetRunButtons.
    ''' </summary>
    Private _isOldFileName As String = ""

    ''' <summary>
    ''' Marks that the document's file name is currently swapped for the temporary one, so the
    ''' original must be put back.
    ''' </summary>
    Private _iscopyscript As Boolean

    Private _funclist As New Dictionary(Of String, Positioner)

    ''' <summary>
    ''' Reset to False when a run starts and again when the run buttons are reset.
    ''' </summary>
    Private _skipmodification As Boolean

    ''' <summary>
    ''' Set to -1 whenever the run buttons change state.
    ''' </summary>
    Private _toCursor As Integer = -1

    ''' <summary>
    ''' Extra text passed to DoTrigger on Ctrl+Space.
    ''' </summary>
    Private _quoteText As String = ""

    ''' <summary>
    ''' Lowercased texts of collapsed outlining nodes, recorded by PreserveNodeStatus and consumed
    ''' by ResetNodeStatus.
    ''' </summary>
    Private _nodeStatus As New SortedList

    ''' <summary>
    ''' Hit test result of the last right-click on text, taken where the context menu opens.
    ''' </summary>
    Private _htr As SyntaxEditorHitTestResult

    ''' <summary>
    ''' Cleared before each Enter auto-correct loop in KeyDown.
    ''' </summary>
    Private position As DocumentPosition = Nothing


    ''' <summary>
    ''' The parent is stored before InitializeComponent so handlers that fire during setup can reach
    ''' it. The editor is docked to fill the control, and the syntax check menu check is restored
    ''' from user settings. If the stored value differs from the designer default, CheckedChanged
    ''' fires, writes the same value back and switches the error list on or off.
    ''' </summary>
    Sub New(parent As PSPlusApp)

        MyBase.New()

        _parent = parent
        Application.DoEvents()

        ' This call is required by the designer.
        InitializeComponent()

        Me.SuspendLayout()


        SyntaxEditorMain.Dock = DockStyle.Fill
        SyntaxEditorMain.BringToFront()

        Application.DoEvents()

        ' Prepares the indicator layer that syntax errors are drawn into, before any check can
        ' run.
        AddErrorLayer()

        Application.DoEvents()

        Application.DoEvents()

        Me.SyntaxCheckToolStripMenuItem.Checked = UserSettingValues.GetUserSettingBoolean(UserSettingValues.settingprops.SyntaxCheckOnOff)

        Me.ResumeLayout()

    End Sub

    ''' <summary>
    ''' The ribbon work runs only once per activation: _merged stays True until HideMenu clears it,
    ''' so repeated ShowMenu calls do not merge the bars twice.
    ''' </summary>
    Public Overrides Sub ShowMenu()
        Me.ActiveControl = SyntaxEditorMain

        If Not _parent Is Nothing Then

            If Not _merged Then
                _merged = True

                rc = _parent.GetRibbonControl

                Execution.MergeRibbonBars(rc)

                ' With no remembered tab, or one whose name ends in ".execution" (for example
                ' "Main.Execution"), the execution tab is selected; any other remembered tab is
                ' left as the ribbon shows it.
                If GlobalVars.selectedTab Is Nothing Then
                    rc.SelectedRibbonTabItem = Execution.RibbonTabItem
                Else
                    If GlobalVars.selectedTab.ToLower.EndsWith(".execution") Then
                        rc.SelectedRibbonTabItem = Execution.RibbonTabItem
                    End If
                End If

                rc.RecalcLayout()

                ' Each activation re-checks the document when checking is on, so the error list
                ' matches this editor rather than the one shown before.
                If SyntaxCheckToolStripMenuItem.Checked Then
                    UserControlErrorList1.ErrorOn = True
                    DoSyntaxCheck()
                Else
                    UserControlErrorList1.ErrorOn = False
                End If

            End If

        End If

        ' If another editor is being debugged, this one shows Run disabled and Cancel enabled, so
        ' a second run cannot start while that session is running.
        If PlusHost.main.debugControl IsNot Nothing Then
            If PlusHost.main.debugControl.isRunning AndAlso Not Me Is PlusHost.main.debugControl Then
                PRV_ButtonState_StepNoDebug()
            End If
        End If


        Try
            Try

                ' Puts the caret position in the main form's position label; a failure here is
                ' logged separately so the status replay below still happens.
                Dim pos As String = "Line " & SyntaxEditorMain.Caret.DisplayDocumentPosition.Line & " Char " & SyntaxEditorMain.Caret.DisplayCharacterColumn
                CType(ParentForm, PSPlusApp).LabelPosition.Text = pos

            Catch ex As Exception

                CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
            End Try

            WriteStatus(_statustext, _statuscolor)

        Catch ex As Exception

            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)

        End Try

    End Sub

    ''' <summary>
    ''' Closes any tooltip and IntelliPrompt popups first, so nothing stays on screen over the next
    ''' editor. The ribbon is then unmerged only if ShowMenu merged it.
    ''' </summary>
    Public Overrides Sub HideMenu()
        Try
            If ToolTip1.Active Then
                ToolTip1.Hide(SyntaxEditorMain)
            End If
        Catch ex As Exception

            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        End Try


        Try

            If SyntaxEditorMain.IntelliPrompt.MemberList.Visible Then
                SyntaxEditorMain.IntelliPrompt.MemberList.Abort()
            End If
            If SyntaxEditorMain.IntelliPrompt.ParameterInfo.Visible Then
                SyntaxEditorMain.IntelliPrompt.ParameterInfo.Hide()
            End If

        Catch ex As Exception

            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)

        End Try


        If Not _parent Is Nothing Then

            If _merged Then

                _merged = False

                Dim rc2 As DevComponents.DotNetBar.RibbonControl = _parent.GetRibbonControl

                If rc2.SelectedRibbonTabItem Is Nothing Then
                    rc2.SelectFirstVisibleRibbonTab()
                Else
                    ' Remembers the selected tab by name, so the next ShowMenu can decide whether
                    ' to reselect the execution tab.
                    GlobalVars.selectedTab = rc2.SelectedRibbonTabItem.Name
                End If

                Execution.RemoveMergedRibbonBars(rc2)

                ' Removing the merged bars can leave no tab selected, so a visible tab is chosen
                ' again.
                If rc2.SelectedRibbonTabItem Is Nothing Then
                    rc2.SelectFirstVisibleRibbonTab()
                End If

                ' Squiggles are cleared on hide; the next ShowMenu check redraws them.
                ClearSquiggleLine()
            End If

        End If

    End Sub

    ''' <summary>
    ''' Drops the references to the parent and the language helper when the control is disposed.
    ''' </summary>
    Private Sub PSEditorControl_Disposed(sender As Object, e As System.EventArgs) Handles MyBase.Disposed
        _parent = Nothing
        languageHelper = Nothing

    End Sub

    ''' <summary>
    ''' Loads sql.xml from the Internal\Parser folder beside the executable. IsUpdating is set to
    ''' True around the load so the language changes are applied together. Automatic outlining
    ''' raises DocumentAutomaticOutliningComplete, which does the first collapse. Any error is
    ''' logged and not rethrown, so a missing language file leaves a plain editor.
    ''' </summary>
    Private Sub Control_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Try

            Dim languageFileName As String = Path.GetDirectoryName(Application.ExecutablePath) + "\Internal\Parser\sql.xml"

            'Specify language file to use and make necessary language definitions


            With SyntaxEditorMain.Document
                .Language.IsUpdating = True
                .LoadLanguageFromXml(languageFileName, 0)
                .Outlining.Mode = OutliningMode.Automatic
                .Language.IsUpdating = False
            End With

            _memberlist = SyntaxEditorMain.IntelliPrompt.MemberList
            _memberlist.ImageList = _parent.GetContextMenuImageList()

            Application.DoEvents()

            ToolTip1.IsBalloon = True
            ToolTip1.ToolTipIcon = System.Windows.Forms.ToolTipIcon.Warning
            BarStatus.AutoHide = PlusHost.main.ErrorListAutohide

        Catch ex As Exception

            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        End Try


    End Sub

    ''' <summary>
    ''' Modifier tests compare for equality, so Ctrl+Alt+Space does not count as Ctrl+Space. The
    ''' snippet, Enter and Ctrl+Space branches run only when nothing is selected; the key code
    ''' switch below runs in every case.
    ''' </summary>
    Public Overrides Sub SyntaxEditorMain_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs)

        If ToolTip1.Active Then
            ToolTip1.Hide(SyntaxEditorMain)
        End If

        Dim isfind As Boolean = False
        Dim foundone As Boolean = False

        Try


            Dim IsShiftDown As Boolean = ((Control.ModifierKeys = Keys.Shift))
            Dim IsCTRLDown As Boolean = ((Control.ModifierKeys = Keys.Control))
            Dim IsCTRLSHIFTDown As Boolean = (Control.ModifierKeys = (Keys.Shift Or Keys.Control))


            If SyntaxEditorMain.SelectedView.SelectedText = "" Then

                ' Ctrl+Space first tries to expand a code snippet shortcut; the later Ctrl+Space
                ' branch runs only when no snippet matched.
                If e.KeyCode = Keys.Space And IsCTRLDown AndAlso SyntaxEditorMain.IntelliPrompt.CodeSnippets.CheckForCodeSnippetShortcut(GlobalVars._PSCodeSnippets) Then

                    e.Handled = True

                ElseIf e.KeyData = Keys.Enter Then


                    If UserSettingValues.GetUserSettingBoolean(UserSettingValues.settingprops.AutoCorrectSyntaxErrors) AndAlso Not SyntaxEditorMain.IntelliPrompt.MemberList.Visible Then

                        Try

                            ' Blank lines skip the auto-correct. The loop calls
                            ' AutoCompleteCharacters at most six times: count reaches 7 on the
                            ' seventh pass and short-circuits the call. Since the function returns
                            ' False, the loop stops after its first call.
                            If SyntaxEditorMain.SelectedView.CurrentDocumentLine.Text.Trim <> "" Then

                                _blocksyntaxcheck = True


                                Dim count As Integer = 0

                                position = Nothing
                                Do
                                    count += 1
                                Loop While count <= 6 AndAlso AutoCompleteCharacters()


                                _blocksyntaxcheck = False

                            End If

                        Catch ex As Exception

                            ' Clears the block in the Catch as well, so a failed auto-correct does
                            ' not leave syntax checking off for good.
                            _blocksyntaxcheck = False
                        End Try

                    End If


                ElseIf e.KeyCode = Keys.Space And IsCTRLDown Then

                    Me.Cursor = Cursors.AppStarting

                    '---- Cancel the inserted "space"
                    Dim word As String = SyntaxEditorMain.SelectedView.GetCurrentWordText()

                    ' Only the last character of the current word matters. If it is one of ! ^ & @
                    ' %, it is removed and passed on as the trigger character; for example "abc@"
                    ' removes "@" and calls DoTrigger with "@". Any other character is kept and
                    ' the trigger gets "".
                    If word.Length > 0 Then
                        word = word.Substring(word.Length - 1)

                        Select Case word
                            Case "!"
                                SyntaxEditorMain.SelectedView.Backspace()
                            Case "^"
                                SyntaxEditorMain.SelectedView.Backspace()
                            Case "&"
                                SyntaxEditorMain.SelectedView.Backspace()
                            Case "@"
                                SyntaxEditorMain.SelectedView.Backspace()
                            Case "%"
                                SyntaxEditorMain.SelectedView.Backspace()
                            Case Else
                                ' Do not cancel
                                word = ""
                        End Select

                    End If

                    languageHelper.DoTrigger("tab", SyntaxEditorMain, _memberlist, word, _quoteText)

                    e.Handled = True
                    Me.Cursor = Cursors.Default

                End If

            End If

            Select Case e.KeyCode

                Case Keys.F5

                    ' Shift+F5 cancels a running script; plain F5 runs only when the Run button is
                    ' enabled. F5 is marked handled either way, so the editor never acts on it.
                    If e.Shift AndAlso GlobalVars.isScriptExecuting Then
                        e.Handled = True
                        cancelExecution()
                    ElseIf ButtonItemRun.Enabled Then
                        Cmd_RunScript(UserControlEditorBase.run_options.normal)
                    End If
                    e.Handled = True

                Case Keys.Right


                    If Not SyntaxEditorMain.SelectedView.SelectedText = "" Then
                        If e.Shift And e.Control Then
                            If SyntaxEditorMain.SelectedView.Selection.Mode = CType(2, SelectionModes) Then
                                Dim lines() As String = SyntaxEditorMain.SelectedView.SelectedText.Split(vbLf)
                                For Each line As String In lines
                                    If line.Contains(vbTab) Then

                                    End If
                                Next
                            End If

                        End If
                    End If


                Case Keys.Tab

                    ' Ctrl+Tab and Ctrl+Shift+Tab are swallowed and return before anything else is
                    ' done.
                    If IsCTRLDown Then
                        e.Handled = True
                        Return
                    ElseIf IsCTRLSHIFTDown Then

                        e.Handled = True
                        Return
                    End If


                Case Keys.Enter

                    ' Ctrl+Shift+Enter sends text to the console and marks a script as executing.
                    ' With no selection, the host is released, a key code is sent and the current
                    ' line is sent. With a selection, Escape is sent through the console, the
                    ' selected text is sent and the selection is collapsed.
                    If IsCTRLSHIFTDown Then

                        Try
                            If SyntaxEditorMain.SelectedView.SelectedText = "" Then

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

    ''' <summary>
    ''' Returns False on every call, so the Enter loop in KeyDown ends after one pass; the Catch
    ''' resumes painting.
    ''' </summary>
    Private Function AutoCompleteCharacters() As Boolean

        Dim prevline As String = ""

        Try
        Catch ex As Exception
            SyntaxEditorMain.ResumePainting()
        End Try

        prevline = ""
        Return False

    End Function

    ''' <summary>
    ''' A cancelled close is ignored. An item tagged "i" opens a new "tab" trigger once DoEvents has
    ''' let the chosen item be inserted.
    ''' </summary>
    Private Sub SyntaxEditorMain_IntelliPromptMemberListClosed(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles SyntaxEditorMain.IntelliPromptMemberListClosing

        If e.Cancel Then
            Return
        End If

        If Not _memberlist.SelectedItem.Tag Is Nothing Then

            Select Case _memberlist.SelectedItem.Tag

                Case Nothing

                Case "i"
                    Application.DoEvents()
                    languageHelper.DoTrigger("tab", SyntaxEditorMain, _memberlist, "", "")

            End Select

        End If

    End Sub

    ''' <summary>
    ''' For file drops, the drag effect is set first: Shift links and anything else copies. "Data"
    ''' is placeholder text used for any source. On the actual drop, Ctrl inserts text built from a
    ''' hint template, Shift inserts the paths, and a plain drop opens known script types in the
    ''' application.
    ''' </summary>
    Private Sub SyntaxEditorMain_PasteDragDrop(ByVal sender As Object, ByVal e As ActiproSoftware.SyntaxEditor.PasteDragDropEventArgs) Handles SyntaxEditorMain.PasteDragDrop



        Dim IsShiftDown As Boolean = (Control.ModifierKeys = Keys.Shift)
        Dim IsCTRLDown As Boolean = (Control.ModifierKeys = Keys.Control)

        If e.DataObject.GetDataPresent(DataFormats.FileDrop) Then

            If IsShiftDown Then
                e.DragEventArgs.Effect = DragDropEffects.Link
            ElseIf IsCTRLDown Then
                e.DragEventArgs.Effect = DragDropEffects.Copy
            Else
                e.DragEventArgs.Effect = DragDropEffects.Copy
            End If
            e.Text = "Data"
        End If



        Select Case e.Source

            Case PasteDragDropSource.DragDrop

                If e.DataObject.GetDataPresent(DataFormats.FileDrop) Then

                    Dim filename As String = ""

                    If IsCTRLDown Then

                        ' Ctrl takes only the first dropped file. Its lowercased extension names
                        ' the hint file; for example C:\x\a.CSV looks up ".csv_shortcut.txt" in
                        ' the Hints folder. Non-empty content has %filename% replaced with the
                        ' first dropped path; otherwise the plain file name is inserted.
                        Dim droplist As Object = e.DataObject.GetData(DataFormats.FileDrop)

                        If TypeOf droplist Is Array Then

                            Dim array As Array = CType(droplist, Array)

                            If array.Length > 0 Then

                                filename = array(0)
                            End If

                        Else

                            filename = CType(droplist, String)

                        End If

                        Dim droptype As String = Path.GetExtension(filename).ToLower

                        Dim hintfile As String = droptype & "_shortcut.txt"

                        Dim hintfilepath As Object = Path.Combine(cGetFolder.GetAppFolder(PermissionCheck.PermissionChecker.FolderType.Hints), hintfile)

                        Dim hintcontent As String = ReadTextFile(hintfilepath)

                        If hintcontent <> "" Then

                            e.Text = hintcontent.Replace("%filename%", droplist(0))

                        Else
                            e.Text = filename
                        End If

                    ElseIf IsShiftDown Then

                        ' Shift inserts every dropped path, one per line, without opening
                        ' anything.
                        Dim droplist As Object = e.DataObject.GetData(DataFormats.FileDrop)

                        If TypeOf droplist Is Array Then

                            Dim array As Array = CType(droplist, Array)

                            e.Text = String.Join(vbCrLf, array.Cast(Of Object)())

                            Return

                        End If

                        e.Text = CStr(droplist)

                    Else

                        Dim doopen As Boolean = False

                        Dim droplist As Object = e.DataObject.GetData(DataFormats.FileDrop)

                        If TypeOf droplist Is Array Then

                            ' Each file with a listed extension is opened as its own document. If
                            ' at least one opened, the drop inserts nothing. For example, dropping
                            ' a.sql and b.txt opens a.sql, and b.txt is neither opened nor
                            ' inserted.
                            For Each filenfo As String In droplist


                                Dim extension As String = Path.GetExtension(filenfo).ToLower
                                Select Case extension
                                    Case ".ps1", ".psm1", ".psd1", ".xml", ".ps1xml", ".vb", ".cs", ".htm", ".html", ".vbs", ".sql"
                                        _parent.OpenFile(filenfo)
                                        doopen = True
                                End Select


                            Next

                        Else

                            Dim extension As String = Path.GetExtension(CStr(droplist)).ToLower
                            Select Case extension

                                Case ".ps1", ".psm1", ".psd1", ".xml", ".ps1xml", ".vb", ".cs", ".htm", ".html", ".vbs", ".sql"

                                    _parent.OpenFile(CStr(droplist))
                                    doopen = True
                            End Select

                        End If


                        If doopen Then
                            e.Text = Nothing
                        Else
                            If TypeOf droplist Is Array Then

                                Dim array As Array = CType(droplist, Array)

                                e.Text = String.Join(vbCrLf, array.Cast(Of Object)())

                            Else

                                e.Text = CStr(droplist)

                            End If
                        End If

                    End If

                End If

        End Select

    End Sub

    ''' <summary>
    ''' The word at the caret is the help topic. When that word is a single space, the text of the
    ''' token before the current one is used instead. An empty key falls back to the "Code Editor"
    ''' topic.
    ''' </summary>
    Public Overrides Sub InvokeHelp()
        Dim key As String

        key = SyntaxEditorMain.SelectedView.GetCurrentWordText

        If key = " " Then

            Try
                Dim t As DynamicToken = SyntaxEditorMain.SelectedView.GetCurrentToken()
                Dim s As TokenStream = SyntaxEditorMain.Document.GetTokenStream(t)
                t = s.ReadReverse
                key = SyntaxEditorMain.Document.GetTokenText(t)

            Catch ex As Exception

                CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)


            End Try

        End If

        If key = "" Then

            key = "Code Editor"

        End If

        GlobalVars._mainapp.ShowHelpForTopic(key)

    End Sub

    Private Sub SyntaxEditorMain_SelectionChanged(ByVal sender As Object, ByVal e As ActiproSoftware.SyntaxEditor.SelectionEventArgs) Handles SyntaxEditorMain.SelectionChanged

        Try

            If Not ParentForm Is Nothing Then
                Dim mainForm As PSPlusApp = CType(ParentForm, PSPlusApp)

                Dim pos As String = "Line " & (e.CaretDocumentPosition.Line + 1) & " Char " & (e.CaretDocumentPosition.Character + 1)

                mainForm.LabelPosition.Text = pos
            End If


        Catch ex As Exception

            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)

        End Try

        ' A check runs only when the caret moves to another line while the document is marked
        ' dirty. The flag is cleared first, so editing within one line never starts a parse.
        If e.LastCaretDocumentPosition.Line <> e.CaretDocumentPosition.Line Then

            If _isDirty Then

                _isDirty = False

                If SyntaxCheckToolStripMenuItem.Checked Then
                    UserControlErrorList1.ErrorOn = True
                    DoSyntaxCheck()
                Else
                    UserControlErrorList1.ErrorOn = False
                End If

            End If

        End If


    End Sub

    Private Sub SyntaxEditorMain_ViewMouseHover(ByVal sender As Object, ByVal e As ActiproSoftware.SyntaxEditor.EditorViewMouseEventArgs) Handles SyntaxEditorMain.ViewMouseHover

        Select Case e.HitTestResult.Target

            ' Only the first display line of a wrapped document line gets the tip. Indicators are
            ' scanned from last to first, and the first "syntaxerror" indicator with a glyph shows
            ' _errmsg, escaped so IntelliPrompt markup in the message is not applied.
            Case SyntaxEditorHitTestTarget.IndicatorMargin

                If e.HitTestResult.DisplayLine.IsFirstForDocumentLine Then

                    Dim documentLine As ActiproSoftware.SyntaxEditor.DocumentLine = e.HitTestResult.DocumentLine

                    If Not documentLine Is Nothing Then

                        'Get the error indicator
                        Dim indicators() As Indicator = documentLine.GetAllVisibleIndicators()
                        For i As Integer = indicators.Length - 1 To 0 Step -1

                            Dim indicator As Indicator = indicators(i)
                            If (indicator.HasGlyph) AndAlso (indicator.Name = "syntaxerror") Then
                                Try
                                    e.ToolTipText = String.Format(My.Resources.Messages.LineContainsError, IntelliPrompt.EscapeMarkupText(_errmsg))
                                Catch ex As Exception
                                    CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
                                End Try

                                Exit For
                            End If
                        Next i

                    End If

                End If

            Case SyntaxEditorHitTestTarget.Text
                ' Hovering over text

                ' Check if over a token

                If Not (e.HitTestResult.Token Is Nothing) Then
                    ' A tooltip already set by another handler is kept. URL and file path tokens
                    ' get their text plus the Ctrl+click hint that ViewMouseDown acts on.
                    If e.ToolTipText Is Nothing Then
                        Try
                            If Not (e.HitTestResult.Token Is Nothing) AndAlso e.HitTestResult.Token.Key = "CommentURL" Then
                                e.ToolTipText = SyntaxEditorMain.Document.GetTokenText(e.HitTestResult.Token) & "<br/><b>CTRL + click to follow link</b>"

                            ElseIf Not (e.HitTestResult.Token Is Nothing) AndAlso e.HitTestResult.Token.Key = "FilePathToken" Then
                                e.ToolTipText = SyntaxEditorMain.Document.GetTokenText(e.HitTestResult.Token) & "<br/><b>CTRL + click to open windows explorer</b>"

                            End If
                        Catch ex As Exception
                            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)

                        End Try
                    End If
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Persists the choice and switches the error list on or off; it does not parse. The next line
    ''' change, activation or end of a run does that.
    ''' </summary>
    Private Sub SyntaxCheckToolStripMenuItem_CheckedChanged(sender As Object, e As EventArgs) Handles SyntaxCheckToolStripMenuItem.CheckedChanged
        UserSettingValues.SetUserSettingBoolean(UserSettingValues.settingprops.SyntaxCheckOnOff, SyntaxCheckToolStripMenuItem.Checked)
        If SyntaxCheckToolStripMenuItem.Checked Then
            UserControlErrorList1.ErrorOn = True
        Else
            UserControlErrorList1.ErrorOn = False
        End If
    End Sub

    ''' <summary>
    ''' A right-click on text enables Paste from the clipboard state and the copy, cut and append
    ''' items from whether text is selected, then opens the context menu at the click point. A
    ''' left-click in the indicator margin on a line that carries a syntax error clears the last
    ''' message and re-checks.
    ''' </summary>
    Public Overrides Sub SyntaxEditorMain_MouseClick(sender As Object, e As System.Windows.Forms.MouseEventArgs)
        If e.Button = Windows.Forms.MouseButtons.Right Then
            Dim hitTestResult As SyntaxEditorHitTestResult = SyntaxEditorMain.HitTest(e.Location)

            Select Case hitTestResult.Target
                Case SyntaxEditorHitTestTarget.Text
                    Dim location As Point = e.Location

                    _htr = SyntaxEditorMain.HitTest(location)

                    PasteToolStripMenuItem.Enabled = SyntaxEditorMain.SelectedView.CanPaste
                    Dim enableselection As Boolean = Not (SyntaxEditorMain.SelectedView.SelectedText = "")
                    CopyAsHTMLSourceToolStripMenuItem.Enabled = enableselection
                    CopyToolStripMenuItem.Enabled = enableselection
                    AppendButtonMenu.Enabled = enableselection
                    CutToolStripMenuItem.Enabled = enableselection
                    ContextMenuStrip1.Show(Me, location)
            End Select


        ElseIf e.Button = Windows.Forms.MouseButtons.Left Then

            Dim hitTestResult As SyntaxEditorHitTestResult = SyntaxEditorMain.HitTest(e.Location)

            Select Case hitTestResult.Target
                Case SyntaxEditorHitTestTarget.IndicatorMargin
                    ' BestFit converts the click point to the nearest offset, and its position
                    ' gives the document line whose indicators are tested.
                    Dim offset As Integer = SyntaxEditorMain.SelectedView.LocationToOffset(e.Location, LocationToPositionAlgorithm.BestFit)
                    Dim line As Integer = SyntaxEditorMain.Document.OffsetToPosition(offset).Line
                    If SyntaxEditorMain.Document.Lines.Item(line).LineIndicators.Contains("syntaxerror") Then
                        _lasterrmsg = ""
                        If SyntaxCheckToolStripMenuItem.Checked Then
                            UserControlErrorList1.ErrorOn = True
                            DoSyntaxCheck()
                        Else
                            UserControlErrorList1.ErrorOn = False
                        End If
                    End If
            End Select

        End If
    End Sub

    Private Sub SyntaxEditorMain_KeyTyped(ByVal sender As Object, ByVal e As ActiproSoftware.SyntaxEditor.KeyTypedEventArgs) Handles SyntaxEditorMain.KeyTyped

        ' Shift+Enter formats the document. Ctrl+G is cancelled and opens the go-to-line form
        ' instead.
        If e.KeyData = (Keys.Enter Or Keys.Shift) Then
            FormatDocument()
        ElseIf e.KeyData = (Keys.G Or Keys.Control) Then
            e.Cancel = True
            SyntaxEditorMain.ShowGoToLineForm(Me)
        End If

        ' KeyCode masks off modifiers, so any Enter, including Shift+Enter, closes open member
        ' list and parameter info popups.
        If ((e.KeyData And Keys.KeyCode) = Keys.Enter) Then
            If SyntaxEditorMain.IntelliPrompt.MemberList.Visible Then
                SyntaxEditorMain.IntelliPrompt.MemberList.Abort()
            End If
            If SyntaxEditorMain.IntelliPrompt.ParameterInfo.Visible Then
                SyntaxEditorMain.IntelliPrompt.ParameterInfo.Hide()
            End If
        End If

    End Sub

    Private Sub SyntaxEditorMain_ViewMouseDown(ByVal sender As Object, ByVal e As ActiproSoftware.SyntaxEditor.EditorViewMouseEventArgs) Handles SyntaxEditorMain.ViewMouseDown

        Try


            ' Only Ctrl+left-click acts, and it cancels the editor's own handling of the click. A
            ' URL token is handed to the shell as typed.
            If Not e.HitTestResult.Token Is Nothing AndAlso e.HitTestResult.Token.Key = "CommentURL" Then

                If (e.Button = Windows.Forms.MouseButtons.Left) And Control.ModifierKeys = Keys.Control Then
                    e.Cancel = True

                    Process.Start(SyntaxEditorMain.Document.GetTokenText(e.HitTestResult.Token))

                End If

            ElseIf Not e.HitTestResult.Token Is Nothing AndAlso e.HitTestResult.Token.Key = "FilePathToken" Then

                If (e.Button = Windows.Forms.MouseButtons.Left) And Control.ModifierKeys = Keys.Control Then

                    e.Cancel = True

                    Dim filepath As String = SyntaxEditorMain.Document.GetTokenText(e.HitTestResult.Token)

                    ' A path that is neither an existing file nor a directory is resolved through
                    ' the parent's silent execution of resolve-path. Single quotes are doubled to
                    ' stay inside the quoted argument; for example O'Brien becomes 'O''Brien'. An
                    ' empty result shows a message and stops. An exception is logged and the
                    ' unresolved path goes on to the checks below.
                    If Not (File.Exists(filepath) OrElse Directory.Exists(filepath)) Then
                        Try
                            Dim fullpath As String = _parent.ExecuteSilentReturnString("resolve-path '" & filepath.Replace("'", "''") & "'")

                            If fullpath = "" Then

                                DevComponents.DotNetBar.MessageBoxEx.Show("Unable to resolve path """ & filepath & """.", "Path not found", MessageBoxButtons.OK, MessageBoxIcon.Information)

                                Return

                            End If

                            filepath = fullpath

                        Catch ex As Exception
                            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
                        End Try
                    End If

                    ' A directory is opened in Explorer. A file is passed with "/select," so
                    ' Explorer opens its folder with the file highlighted.
                    If Directory.Exists(filepath) Then
                        Dim startInfo As New ProcessStartInfo

                        startInfo.Arguments = filepath
                        startInfo.FileName = "explorer.exe"
                        Process.Start(startInfo)
                    ElseIf File.Exists(filepath) Then
                        Dim startInfo As New ProcessStartInfo

                        startInfo.Arguments = "/select," & filepath
                        startInfo.FileName = "explorer.exe"

                        Process.Start(startInfo)

                    Else
                        DevComponents.DotNetBar.MessageBoxEx.Show("Path """ & filepath & """ not found.", "Path not found", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If

                End If

            ElseIf e.HitTestResult.Target = SyntaxEditorHitTestTarget.IndicatorMargin Then

                Dim documentLine As DocumentLine = e.HitTestResult.DocumentLine

            End If

        Catch ex As Exception

            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        End Try


    End Sub

    ''' <summary>
    ''' Collapses "CodeBlockRegion" nodes on the first outlining pass only; hasInit keeps later
    ''' passes from undoing what the user expanded.
    ''' </summary>
    Private Sub SyntaxEditorMain_DocumentAutomaticOutliningComplete(ByVal sender As Object, ByVal e As ActiproSoftware.SyntaxEditor.DocumentModificationEventArgs) Handles SyntaxEditorMain.DocumentAutomaticOutliningComplete
        'Collapse the code block regions once
        If hasInit Then
            Return
        End If
        SyntaxEditorMain.Document.Outlining.RootNode.CollapseDescendants("CodeBlockRegion")
        hasInit = True
    End Sub

    Private Sub SyntaxEditorMain_IntelliPromptParameterInfoSelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SyntaxEditorMain.IntelliPromptParameterInfoSelectedIndexChanged
        ' For a FuncDef context, the tip text for the newly selected overload is rebuilt around
        ' the current parameter index. The popup is then resized in place, because the new text
        ' can be longer or shorter.
        If SyntaxEditorMain.IntelliPrompt.ParameterInfo.Visible And TypeOf SyntaxEditorMain.IntelliPrompt.ParameterInfo.Context Is FuncDef Then

            SyntaxEditorMain.IntelliPrompt.ParameterInfo.Info(SyntaxEditorMain.IntelliPrompt.ParameterInfo.SelectedIndex) = TypeLib.GetQuickInfoForFunctionDeclaration(SyntaxEditorMain, SyntaxEditorMain.IntelliPrompt.ParameterInfo.Context, SyntaxEditorMain.IntelliPrompt.ParameterInfo.ParameterIndex, SyntaxEditorMain.IntelliPrompt.ParameterInfo.SelectedIndex)
            SyntaxEditorMain.IntelliPrompt.ParameterInfo.MeasureAndResize(SyntaxEditorMain.IntelliPrompt.ParameterInfo.Bounds.Location)

        End If

    End Sub

    Private Sub SyntaxEditorMain_IntelliPromptTipLinkClick(ByVal sender As Object, ByVal e As IntelliPromptTipLinkClickEventArgs) Handles SyntaxEditorMain.IntelliPromptTipLinkClick

        ' An "F1:" link opens help for the text after the three-character prefix; for example
        ' "F1:SELECT" opens the "SELECT" topic.
        If e.HRef.StartsWith("F1:") Then
            SyntaxEditorMain.IntelliPrompt.MemberList.Abort()

            Try
                Dim key As String = e.HRef.Substring(3)
                GlobalVars._mainapp.ShowHelpForTopic(key)
            Catch ex As Exception

                CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)

            End Try

        ElseIf e.HRef.StartsWith("wmi:") Then


            ' A "wmi:" link carries a class name after the four-character prefix. Unless the
            ' current token's ID is 0, the code steps one token back. If that token has ID 1, it
            ' reads forward, at most twice, while the IDs stay 1. The reached token's range is
            ' replaced by the class name, and "autocomplete2" is triggered once focus is back.
            Dim cimclass As Object = e.HRef.Substring(4)

            Dim token As TokenBase = SyntaxEditorMain.SelectedView.GetCurrentToken()

            ' Retrieve token up one level
            If Not token.ID = 0 Then

                Dim stream As TokenStream = SyntaxEditorMain.Document.GetTokenStream(token)
                token = stream.ReadReverse

                If token.ID = 1 Then
                    token = stream.Read
                    If token.ID = 1 Then
                        token = stream.Read
                    End If
                End If
            End If

            ' Replace the token text and end focus
            SyntaxEditorMain.Document.ReplaceText(DocumentModificationType.Undefined, New TextRange(token.StartOffset, token.EndOffset), CStr(cimclass))
            Me.Focus()
            Application.DoEvents()

            languageHelper.DoTrigger("autocomplete2", SyntaxEditorMain, _memberlist, "", "")

        Else

            DevComponents.DotNetBar.MessageBoxEx.Show("This could open a more detailed help window or redirect to some reference web site", "SQL File", MessageBoxButtons.OK, MessageBoxIcon.Information)

        End If

    End Sub

    Private Sub SyntaxEditorMain_IntelliPromptTipImageRequested(ByVal sender As Object, ByVal e As ActiproSoftware.SyntaxEditor.IntelliPromptTipImageRequestedEventArgs) Handles SyntaxEditorMain.IntelliPromptTipImageRequested
        ' The source name is compared in lowercase, so "F1" and "f1" both get the help image.
        Select Case e.Source.ToLower()
            Case "f1"
                e.Image = My.Resources.Resources.help2
        End Select
    End Sub

    Private Sub SyntaxEditorMain_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles SyntaxEditorMain.MouseDown
        If ToolTip1.Active Then
            ToolTip1.Hide(SyntaxEditorMain)
        End If

    End Sub

    ''' <summary>
    ''' On Tab, the command is cleared and the same object is assigned back, so Tab keeps its
    ''' original command. On Error Resume Next ignores any failure in either assignment.
    ''' </summary>
    Private Sub SyntaxEditorMain_KeyTyping1(sender As Object, e As ActiproSoftware.SyntaxEditor.KeyTypingEventArgs) Handles SyntaxEditorMain.KeyTyping


        On Error Resume Next
        If e.KeyData = Keys.Tab Then

            Dim savecommand As Object = e.Command
            e.Command = Nothing
            e.Command = savecommand

        End If

    End Sub

    ''' <summary>
    ''' Runs the document, the selection, or the text before or after the caret. A full-document run
    ''' of a saved, unchanged, named file runs that file from disk as it is. Otherwise the text is
    ''' written to disk first, to the real file or to mytempname, and the file name is passed to the
    ''' parent's RunCommand. Painting stays suspended while selections and line colors change. The
    ''' inner Catch resumes painting and restores the swapped file name before rethrowing to the
    ''' outer Catch, which logs it.
    ''' </summary>
    Public Overrides Sub Cmd_RunScript(options As UserControlEditorBase.run_options, Optional ByVal range As UserControlEditorBase.run_range = UserControlEditorBase.run_range.all)

        If Not GlobalVars._formloaded Then Return

        Try


            Dim filename As String = SyntaxEditorMain.Document.Filename
            Dim ismodified As Boolean = SyntaxEditorMain.Document.Modified
            Dim quickclickscript As Boolean = GlobalData.CheckQuickClick(SyntaxEditorMain)


            ' Access checks apply only to a full-document run of a named file that is not a
            ' quick-click script; other runs go to the temporary file.
            If Not (filename = "") And Not (quickclickscript) AndAlso range = run_range.all Then

                Dim fileinfo As New System.IO.FileInfo(filename)


                If fileinfo.Exists Then

                    If ismodified Then ' Else save to file with no test

                        ' A modified read-only file cannot be saved back before running, so the
                        ' run stops with a message.
                        If fileinfo.IsReadOnly Then
                            DevComponents.DotNetBar.MessageBoxEx.Show("You are attempting to run:" & vbCrLf & fileinfo.FullName & vbCrLf &
                            vbCrLf &
                            "This file has been modified but can’t be saved back to the current path. We need to save it in order to Run it." & vbCrLf + vbCrLf + "File access problem detected. Save the file to another location before running it again.", "Run Scripts", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            Return
                        End If

                    End If


                Else

                    Dim dinfo As New DirectoryInfo(fileinfo.Directory.ToString)
                    ' For a file that no longer exists, its folder is tested. Result 2 allows the
                    ' run. Result 0 always stops it. Result 1 stops it only when there are changes
                    ' that would have to be written there.
                    Dim res As Integer = GlobalData.TestPathPermission(dinfo.FullName)

                    Select Case res

                        Case 2 ' OK

                        Case 0
                            DevComponents.DotNetBar.MessageBoxEx.Show("You are attempting to run:" & vbCrLf & fileinfo.FullName & vbCrLf &
                            vbCrLf &
                            "Directory does not exist or is inaccessible. Save the file to another location before running it again.", "Run Scripts", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            Return
                        Case 1

                            If ismodified Then

                                DevComponents.DotNetBar.MessageBoxEx.Show("You are attempting to run:" & vbCrLf & fileinfo.FullName & vbCrLf &
                            vbCrLf &
                            "This file has been modified but can’t be saved back to the current path. We need to save it in order to Run it." & vbCrLf + vbCrLf + "File access problem detected. Save the file to another location before running it again.", "Run Scripts", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                Return
                            End If


                    End Select


                End If

            End If


            If ToolTip1.Active Then
                ToolTip1.Hide(SyntaxEditorMain)
            End If

            _skipmodification = False


            ' An active snippet, member list or parameter tip is closed first, so a half-finished
            ' snippet or popup text does not end up in the run.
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

            If filename Is Nothing Then
                filename = ""
            End If

            SyntaxEditorMain.SuspendPainting()
            Try

            If range = UserControlEditorBase.run_range.toPosition Then
                ' With the caret at offset 0 there is nothing before it, so the run ends with
                ' painting resumed. Otherwise offsets 0 up to the caret are selected; for example,
                ' caret 120 selects the first 120 characters, and the selection path below runs
                ' them.
                If SyntaxEditorMain.Caret.Offset = 0 Then
                    SyntaxEditorMain.ResumePainting()
                    Exit Sub
                End If
                Dim textRange As New TextRange(0, SyntaxEditorMain.Caret.Offset)

                SyntaxEditorMain.SelectedView.Selection.SelectRange(textRange)

            ElseIf range = UserControlEditorBase.run_range.fromPosition Then

                ' Selects from the caret to the end of the document, so the selection path below
                ' runs that tail.
                Dim textRange As New TextRange(SyntaxEditorMain.Caret.Offset, SyntaxEditorMain.Document.Length)

                SyntaxEditorMain.SelectedView.Selection.SelectRange(textRange)
            End If

            ' Untitled text, any selection (including one made just above) and .snippet files run
            ' from the temporary file. The real name and modified flag are kept for restoring
            ' later, and ismodified is forced to True so the temporary file is always written.
            If filename = "" Or Not SyntaxEditorMain.SelectedView.SelectedText = "" Or filename.ToLower.EndsWith(".snippet") Then

                filename = mytempname

                _isOldFileName = SyntaxEditorMain.Document.Filename
                _ismodifiedscript = SyntaxEditorMain.Document.Modified
                _iscopyscript = True
                SyntaxEditorMain.Document.Filename = filename
                ismodified = True

            End If

            If ismodified Then

                If Not SyntaxEditorMain.SelectedView.SelectedText = "" Then

                    Using writer As System.IO.TextWriter = New System.IO.StreamWriter(filename, False, GlobalData.DetectEncoding(filename))

                    For i As Integer = 0 To SyntaxEditorMain.SelectedView.Selection.StartDocumentPosition.Line - 1

                        writer.WriteLine("-- discarded")
                    Next

                    writer.Write(SyntaxEditorMain.SelectedView.SelectedText)


                    End Using

                    Dim startLineNumber As Integer = SyntaxEditorMain.SelectedView.Selection.StartDocumentPosition.Line
                    Dim endLineNumber As Integer = SyntaxEditorMain.SelectedView.Selection.EndDocumentPosition.Line

                    ' The upper bound is Count, so every line index from 0 to Count-1 has a slot.
                    ' Lines outside the selection get a gray background and a red margin mark, and
                    ' lines inside get a green mark. Every original mark color is saved first.
                    ReDim _linecolors(SyntaxEditorMain.Document.Lines.Count)

                    For Each line As ActiproSoftware.SyntaxEditor.DocumentLine In SyntaxEditorMain.Document.Lines

                        If line.Index < startLineNumber Or line.Index > endLineNumber Then
                            line.BackColor = System.Drawing.Color.LightGray
                            _linecolors(line.Index) = line.SelectionMarginMarkColor
                            line.SelectionMarginMarkColor = System.Drawing.Color.Red
                        Else
                            _linecolors(line.Index) = line.SelectionMarginMarkColor
                            line.SelectionMarginMarkColor = System.Drawing.Color.LightGreen

                        End If

                    Next

                    SyntaxEditorMain.SelectedView.Selection.Collapse()

                    _isSelectionRun = True


                Else

                    _isSelectionRun = False
                    ' A full-document run saves with the control's encoding and CRLF line ends.
                    ' Modified is cleared only when the real file was written, not the temporary
                    ' copy, so the original document still shows its unsaved changes.
                    SyntaxEditorMain.Document.SaveFile(filename, Encoding, LineTerminator.CarriageReturnNewline)
                    If _iscopyscript Then

                    Else
                        SyntaxEditorMain.Document.Modified = False
                        ismodified = False
                    End If
                End If

            End If

            Catch
                SyntaxEditorMain.ResumePainting()
                If _iscopyscript Then
                    SyntaxEditorMain.Document.Filename = _isOldFileName
                    _isOldFileName = ""
                    _iscopyscript = False
                End If
                Throw
            End Try

            SyntaxEditorMain.SelectedView.Selection.Collapse()
            SyntaxEditorMain.ResumePainting()


            ' Painting is restored before the status and ribbon changes. The execution tab is
            ' selected inside its own Try so a ribbon failure does not stop the run.
            PlusHost.main.debugShouldExit = False

            ShowRunControls()

            Try

                rc.SelectedRibbonTabItem = Execution.RibbonTabItem

            Catch ex As Exception

                CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
            End Try


            _parent.RunCommand(filename)

        Catch ex As Exception

            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)

        End Try
    End Sub

    ''' <summary>
    ''' Refreshes the console's color table before a run starts.
    ''' </summary>
    Private Sub ShowRunControls()

        _parent.Master().ct.UpdateColorTable()

    End Sub

    ''' <summary>
    ''' Returns the whole file, or "" when the file is missing or reading fails; callers treat "" as
    ''' no hint content.
    ''' </summary>
    Private Function ReadTextFile(path As String) As String

        If File.Exists(path) Then
            Try

                Dim sReader As StreamReader = New StreamReader(path)
                Dim result As String = sReader.ReadToEnd()
                sReader.Close()

                Return result
            Catch ex As Exception


            End Try

        End If

        Return ""

    End Function

    Friend Overrides Function GetDocType() As String

        Return ".sql"

    End Function

    ''' <summary>
    ''' Inserts CRLF after the first space that follows more than 80 characters since the last
    ''' inserted break. For example, a space at character 86 gets a break after it. Words are never
    ''' split, and line breaks already in the text do not reset the count.
    ''' </summary>
    Private Function ShortenTip(ByVal text As String) As String

        Dim lineLength As Integer
        Dim sb As New StringBuilder
        lineLength = 0

        For charpos As Integer = 0 To text.Length - 1
            Dim char1 As Char = text.Substring(charpos, 1)
            sb.Append(char1)
            lineLength += 1
            If char1 = " " And lineLength > 80 Then
                lineLength = 0
                sb.Append(vbCrLf)
            End If
        Next

        Return sb.ToString()
    End Function

    ''' <summary>
    ''' Walks backward from the token at the offset and returns the first one whose ID matches. The
    ''' walk stops with Nothing on reaching a token that starts at offset 0, so the document's first
    ''' token is never returned.
    ''' </summary>
    Private Function FindTokenReverse(ByVal offset As Integer, ByVal token As Integer) As TokenBase

        Dim stream As TokenStream = SyntaxEditorMain.Document.GetTokenStream(SyntaxEditorMain.Document.GetTextStream(offset).Token)

        Do

            Dim gt As TokenBase = stream.ReadReverse

            If gt.StartOffset > 0 Then

                If gt.ID = token Then

                    Return gt

                End If

            Else

                Exit Do

            End If

        Loop

        Return Nothing

    End Function

    Public Overrides Sub FormatDocument()

        Try

            GlobalVars.keytoken = SyntaxEditorMain.SelectedView.GetCurrentToken

            Dim keytokenOffset As Object = SyntaxEditorMain.Caret.Offset - GlobalVars.keytoken.StartOffset

            Dim displayLine As Integer = SyntaxEditorMain.SelectedView.CurrentDisplayLine.Index

            Dim firstVisible As Integer = SyntaxEditorMain.SelectedView.FirstVisibleDisplayLineIndex

            Dim oldPos As Integer = displayLine - firstVisible


            SyntaxEditorMain.SuspendPainting()


            SyntaxEditorMain.Document.Language.FormatDocument(SyntaxEditorMain.Document)


            ' When the caret sat on the document end token, its new start is the new document
            ' length; this method sets GlobalVars.keytokenoffset only in this case.
            If GlobalVars.keytoken.Key.ToLower = "documentendtoken" Then

                Try
                    GlobalVars.keytokenoffset = SyntaxEditorMain.Document.Length
                Catch ex As Exception
                    CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
                End Try


            End If

            SyntaxEditorMain.Caret.Offset = GlobalVars.keytokenoffset + keytokenOffset

            displayLine = SyntaxEditorMain.Document.Lines.IndexOf(GlobalVars.keytokenoffset)

            Dim newfirstvisible As Integer = displayLine - oldPos
            If newfirstvisible < 0 Then
                newfirstvisible = 0
            End If

            SyntaxEditorMain.SelectedView.FirstVisibleDisplayLineIndex = newfirstvisible


            SyntaxEditorMain.ResumePainting()

        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        End Try

    End Sub

    ''' <summary>
    ''' Records the lowercased text of each collapsed node, skipping duplicates. Once the first
    ''' collapsed node is seen, On Error GoTo 0 turns error suppression off for the rest of the
    ''' loop.
    ''' </summary>
    Private Sub PreserveNodeStatus()
        On Error Resume Next
        _nodeStatus.Clear()
        For Each nd As OutliningNode In SyntaxEditorMain.Document.Outlining.RootNode

            If Not nd.Expanded Then
                If Not _nodeStatus.ContainsKey(nd.Text.ToLower) Then
                    _nodeStatus.Add(nd.Text.ToLower, True)

                End If
                On Error GoTo 0
            End If
        Next


    End Sub

    ''' <summary>
    ''' Collapses every node whose lowercased text was recorded, so two nodes with the same text
    ''' both collapse, then forgets the record.
    ''' </summary>
    Private Sub ResetNodeStatus()
        On Error Resume Next

        For Each nd As OutliningNode In SyntaxEditorMain.Document.Outlining.RootNode
            If _nodeStatus.ContainsKey(nd.Text.ToLower) Then
                nd.Expanded = False
            End If
        Next

        _nodeStatus.Clear()

    End Sub

    ''' <summary>
    ''' Skipped while blocked by the Enter auto-correct and whenever the debugger is not inactive.
    ''' The whole document, with trailing whitespace trimmed, is parsed with the Sql100 grammar and
    ''' quoted identifiers off.
    ''' </summary>
    Private Sub DoSyntaxCheck()

        If _blocksyntaxcheck Then Return

        If PlusHost.main.debugState <> PlusHost.main.Enumdebugstate.inactive Then Return

        Me._errmsg = ""

        Try
            Dim cache As SQLParser = New SQLParser()

            UserControlErrorList1.errorsListViewEX.BeginUpdate()
            UserControlErrorList1.errorsListViewEX.Items.Clear()
            _ErrorList.Clear()

            ' Each ParseError becomes a list row with line, column, message and image 6, and an
            ' ErrorItem with the same data in _ErrorList; old rows and items are cleared first.
            ' The list is only redrawn once after EndUpdate, and indicators and squiggles are then
            ' rebuilt from the new errors.
            Dim errors As IList(Of ParseError) = cache.ParseCode(SqlVersion.Sql100, False, SyntaxEditorMain.Document.Text.TrimEnd())
            Dim code As IScriptFragment = cache.Fragment

            If Not (errors Is Nothing) Then

                For Each [error] As ParseError In errors

                    Dim itm As New System.Windows.Forms.ListViewItem(New String() {[error].Line.ToString(), [error].Column.ToString(), [error].Message})
                    itm.ImageIndex = 6
                    UserControlErrorList1.errorsListViewEX.Items.Add(itm)

                    Dim item As New ErrorItem([error].Line.ToString(), [error].Column.ToString, [error].Message, itm.ImageIndex)
                    _ErrorList.Add(item)
                Next

            End If

            UserControlErrorList1.errorsListViewEX.EndUpdate()
            ClearIndicatorsInvoke()
            ClearSquiggleLine()
            AddErrorIndicator()

        Catch ex As Exception
            ' If parsing or listing throws, only the syntax error line indicators are removed.
            SyntaxEditorMain.Document.LineIndicators.Clear("syntaxerror")
        End Try


    End Sub

    Private Sub AddComments()
        Try

            ' Prefixes "-- " to each selected line; RemoveComments strips the same prefix, so the
            ' two undo each other.
            SyntaxEditorMain.SelectedView.CommentLines("-- ")

        Catch ex As Exception

            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)

        End Try

    End Sub

    Private Sub RemoveComments()
        Try

            SyntaxEditorMain.SelectedView.UncommentLines("-- ")

        Catch ex As Exception

            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)

        End Try

    End Sub

    Private Sub IndentLines()
        Try

            SyntaxEditorMain.SelectedView.Indent()

        Catch ex As Exception

            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)

        End Try
    End Sub

    Private Sub OutdentLines()
        Try

            SyntaxEditorMain.SelectedView.Outdent()

        Catch ex As Exception

            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)

        End Try
    End Sub

    ''' <summary>
    ''' Expands or collapses every node, and enables only the menu item for the opposite action.
    ''' </summary>
    Private Sub ToggleOutlining(ByVal _isOutliningExpanded As Boolean)
        If _isOutliningExpanded Then
            SyntaxEditorMain.Document.Outlining.RootNode.ExpandDescendants()
            CollapseAllOutliningToolStripMenuItem.Enabled = True
            ExpandAllOutliningToolStripMenuItem.Enabled = False
        Else
            SyntaxEditorMain.Document.Outlining.RootNode.CollapseDescendants()
            CollapseAllOutliningToolStripMenuItem.Enabled = False
            ExpandAllOutliningToolStripMenuItem.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Removes the bookmark if the caret's line has one, and adds one there otherwise.
    ''' </summary>
    Private Sub ToggleBookmark()

        If SyntaxEditorMain.SelectedView.CurrentDocumentLine.LineIndicators.Contains(BookmarkLineIndicator.DefaultName) Then
            SyntaxEditorMain.SelectedView.CurrentDocumentLine.LineIndicators.Clear(BookmarkLineIndicator.DefaultName)
        Else
            SyntaxEditorMain.Document.LineIndicators.Add(New BookmarkLineIndicator(), SyntaxEditorMain.Caret.DocumentPosition.Line)
        End If

    End Sub

    Private Sub ToggleBookmarkEnable()

        Dim index As Integer

        ' IndexOf returns -1 when the current line has no bookmark. Otherwise CanNavigateTo is
        ' flipped and the editor is repainted.
        index = SyntaxEditorMain.SelectedView.CurrentDocumentLine.LineIndicators.IndexOf(BookmarkLineIndicator.DefaultName)
        If index <> -1 Then
            DirectCast(SyntaxEditorMain.SelectedView.CurrentDocumentLine.LineIndicators(index), BookmarkLineIndicator).CanNavigateTo = _
                Not DirectCast(SyntaxEditorMain.SelectedView.CurrentDocumentLine.LineIndicators(index), BookmarkLineIndicator).CanNavigateTo
            SyntaxEditorMain.Invalidate()
        End If
    End Sub

    Private Sub ToggleBookmarkEnableAll()

        Dim index As Integer

        ' Flips each bookmark separately rather than setting one state for all. For example, two
        ' enabled and one disabled become two disabled and one enabled.
        For Each line As DocumentLine In SyntaxEditorMain.Document.Lines
            index = line.LineIndicators.IndexOf(BookmarkLineIndicator.DefaultName)
            If index <> -1 Then
                DirectCast(line.LineIndicators(index), BookmarkLineIndicator).CanNavigateTo = _
                    Not DirectCast(line.LineIndicators(index), BookmarkLineIndicator).CanNavigateTo
                SyntaxEditorMain.Invalidate()
            End If
        Next
    End Sub

    Private Sub ClearAllBookmarks()

        SyntaxEditorMain.Document.LineIndicators.Clear(BookmarkLineIndicator.DefaultName)
    End Sub

    Private Sub MoveNextBookmark()

        SyntaxEditorMain.SelectedView.GotoNextLineIndicator(BookmarkLineIndicator.DefaultName)
    End Sub

    Private Sub MovePrevBookmark()
        SyntaxEditorMain.SelectedView.GotoPreviousLineIndicator(BookmarkLineIndicator.DefaultName)
    End Sub

    Friend Overloads Overrides Function GetIcon() As System.Drawing.Image

        ' A read-only document gets the locked icon.
        If _readonly Then

            Return My.Resources.Resources.document_tsql_locked

        End If

        Return My.Resources.Resources.document_tsql

    End Function

    Friend Function isDirty() As Boolean

        Return SyntaxEditorMain.Document.Modified

    End Function

    Friend Function GetDocumentText() As String

        Return SyntaxEditorMain.Document.Text

    End Function


    Friend Function GetDocumentLineText(ByVal index As Integer) As String

        ' An index equal to or past Count returns "", and errors in Item are suppressed.
        If index >= SyntaxEditorMain.Document.Lines.Count Then Return ""

        ' A negative index passes the check above, and the suppressed error makes the function
        ' return Nothing rather than "".
        On Error Resume Next


        Return SyntaxEditorMain.Document.Lines.Item(index).Text

    End Function

    Overloads Sub OpenFile(ByVal path As String)

        _parent.OpenFile(path)

    End Sub

    ''' <summary>
    ''' Member filter that matches when the member's name equals the search object's string form.
    ''' </summary>
    Public Shared Function DelegateToSearchCriteria(ByVal objMemberInfo As MemberInfo, ByVal objSearch As Object) As Boolean
        If objMemberInfo.Name.ToString() = objSearch.ToString Then
            Return True
        Else
            Return False
        End If
    End Function

    Private Sub ButtonItemRun_Click(sender As Object, e As EventArgs) Handles ButtonItemRun.Click

        Cmd_RunScript(UserControlEditorBase.run_options.normal)

    End Sub


    Private Sub ButtonItemCancel_Click(sender As Object, e As EventArgs) Handles ButtonItemCancel.Click
        cancelExecution()
    End Sub

    Private Sub ButtonRemoveComments_Click(sender As Object, e As EventArgs) Handles ButtonItemRemoveComments.Click
        RemoveComments()
    End Sub

    Private Sub RichTextBox1_MouseDoubleClick(sender As Object, e As System.Windows.Forms.MouseEventArgs)

        If e.Button = Windows.Forms.MouseButtons.Left Then
            _parent.BringToFront()
        End If

    End Sub

    Private Sub BlockCommentToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles BlockCommentToolStripMenuItem.Click
        AddComments()
    End Sub

    Private Sub UncommentToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles UncommentToolStripMenuItem.Click
        RemoveComments()
    End Sub

    Private Sub IncreaseLineIndentToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles IncreaseLineIndentToolStripMenuItem.Click
        IndentLines()
    End Sub

    Private Sub DecreaseLineIndentToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles DecreaseLineIndentToolStripMenuItem.Click
        OutdentLines()
    End Sub

    Private Sub CollapseAllOutliningToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CollapseAllOutliningToolStripMenuItem.Click
        ToggleOutlining(False)
    End Sub

    Private Sub ExpandAllOutliningToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ExpandAllOutliningToolStripMenuItem.Click
        ToggleOutlining(True)
    End Sub

    Private Sub ToolStripMenuItemToggleBookmark_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItemToggleBookmark.Click
        ToggleBookmark()
    End Sub

    Private Sub ToolStripMenuItemEnableAllBookmarks_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItemEnableAllBookmarks.Click
        ToggleBookmarkEnableAll()
    End Sub

    Private Sub ToolStripEnableBookmark_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItemEnableBookmark.Click
        ToggleBookmarkEnable()
    End Sub

    Private Sub ToolStripMenuItemMoveNextBookmark_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItemMoveNextBookmark.Click
        MoveNextBookmark()
    End Sub

    Private Sub ToolStripMenuItemMovePrevBookmark_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItemMovePrevBookmark.Click
        MovePrevBookmark()
    End Sub

    Private Sub ToolStripMenuItemClearAllBookmarks_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItemClearAllBookmarks.Click
        ClearAllBookmarks()
    End Sub

    Private Sub CopyToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CopyToolStripMenuItem.Click
        SyntaxEditorMain.SelectedView.CopyToClipboard()
    End Sub

    Private Sub DdToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AppendButtonMenu.Click
        SyntaxEditorMain.SelectedView.CopyAndAppendToClipboard()
    End Sub

    Private Sub CutToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CutToolStripMenuItem.Click
        SyntaxEditorMain.SelectedView.CutToClipboard()
    End Sub

    Private Sub InsertSnippetToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles InsertSnippetToolStripMenuItem.Click
        InsertSnippet()
    End Sub

    Private Sub CopyAsHTMLSourceToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CopyAsHTMLSourceToolStripMenuItem.Click



        Clipboard.Clear()

        Dim tt As String = ""

        ' With no selection the whole document is exported. A selection exports LastOffset minus
        ' FirstOffset characters; for example, offsets 10 to 25 export 15. Both use inline-styled
        ' HTML wrapped in pre tags and replace the clipboard text.
        If SyntaxEditorMain.SelectedView.SelectedText = "" Then
            tt = SyntaxEditorMain.Document.GetTextAsHtml(HtmlExportType.InlineStyle, LineTerminator.CarriageReturnNewline)
        Else

            Dim writeStartOffset As Integer
            Dim writeLength As Integer


            Dim r As TextRange = SyntaxEditorMain.SelectedView.Selection.TextRange
            writeStartOffset = -1
            writeLength = -1
            writeStartOffset = r.FirstOffset
            writeLength = r.LastOffset - r.FirstOffset

            tt = SyntaxEditorMain.Document.GetSubstringAsHtml(HtmlExportType.InlineStyle, writeStartOffset, writeLength, LineTerminator.CarriageReturnNewline) & vbCrLf
        End If

        tt = "<pre>" & tt & "</pre>"
        Clipboard.SetText(tt)


    End Sub

    Private Sub PasteToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles PasteToolStripMenuItem.Click
        SyntaxEditorMain.SelectedView.PasteFromClipboard()
    End Sub

    Private Sub AllToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AllToolStripMenuItem.Click
        ' Collapses the selection first, because selected text would make Cmd_RunScript run only
        ' the selection. The timer then returns focus to the editor.
        SyntaxEditorMain.SelectedView.Selection.Collapse()
        Cmd_RunScript(UserControlEditorBase.run_options.normal, UserControlEditorBase.run_range.all)
        TimerFocusEditor.Enabled = True
    End Sub

    Private Sub SelectionToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SelectionToolStripMenuItem.Click

        ' An empty selection stops with a warning. The selection itself reaches the run through
        ' the selected-text path of Cmd_RunScript.
        If SyntaxEditorMain.SelectedView.SelectedText = "" Then

            DevComponents.DotNetBar.MessageBoxEx.Show("You did not select code to execute.", "No Selection", MessageBoxButtons.OK, MessageBoxIcon.Warning)

            Return

        End If

        Cmd_RunScript(UserControlEditorBase.run_options.normal, UserControlEditorBase.run_range.selection)

    End Sub


    Private Sub UpToHereToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles UpToHereToolStripMenuItem.Click
        Cmd_RunScript(UserControlEditorBase.run_options.normal, UserControlEditorBase.run_range.toPosition)
    End Sub

    Private Sub FromHereToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles FromHereToolStripMenuItem.Click
        Cmd_RunScript(UserControlEditorBase.run_options.normal, UserControlEditorBase.run_range.fromPosition)
    End Sub

    Private Sub RunToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles RunToolStripMenuItem.Click

        With SyntaxEditorMain.PrintSettings

            ' Untitled documents get the Untitled text with the date and time. Named ones get the
            ' lowercased file name with the date and time.
            If SyntaxEditorMain.Document.Filename Is Nothing Then
                .DocumentTitle = My.Resources.Messages.Untitled & " - " & DateTime.Now.ToLongDateString & " " &
                    My.Resources.Messages.txtPrint1 & " " &
                    DateTime.Now.ToLongTimeString & _
                           vbCrLf & "visit http://www.script-community.example"
            Else

                .DocumentTitle = System.IO.Path.GetFileName(SyntaxEditorMain.Document.Filename).ToLower & " " &
               My.Resources.Messages.txtPrint1 & " " & DateTime.Now.ToLongDateString & " " &
               DateTime.Now.ToLongTimeString & _
                    vbCrLf & "visit http://www.script-community.example"
            End If


            ' Copies the editor's margin, whitespace and wrap settings into the print settings.
            ' Outlining indicators are printed, and collapsed regions are not expanded for
            ' printing.
            .LineNumberMarginVisible = SyntaxEditorMain.LineNumberMarginVisible
            .WhitespaceLineEndsVisible = SyntaxEditorMain.WhitespaceLineEndsVisible
            .WhitespaceTabsVisible = SyntaxEditorMain.WhitespaceTabsVisible
            .WordWrapGlyphVisible = SyntaxEditorMain.WordWrapGlyphVisible
            .WordWrap = SyntaxEditorMain.WordWrap
            .OutliningIndicatorsVisible = True
            .ExpandOutliningNodes = False

        End With

        SyntaxEditorMain.PrintPreview()
    End Sub

    Private Sub AutoformatToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AutoformatToolStripMenuItem.Click
        FormatDocument()
    End Sub

    Private Sub ButtonItemComment_Click(sender As Object, e As EventArgs) Handles ButtonItemComment.Click
        AddComments()
    End Sub

    Public Delegate Sub _ShowBusy()
    ''' <summary>
    ''' Queues the busy display on the control's thread without waiting for it.
    ''' </summary>
    Friend Sub ShowBusy()
        Me.BeginInvoke(New _ShowBusy(AddressOf PRV_ShowBusy))
    End Sub

    Private Sub PRV_ShowBusy()

        ' Returns once _doShowBusy is set; this method sets it and never clears it. The first span
        ' in the "Current statement" layer is replaced by a busy indicator over the same range at
        ' priority 300, and that range is scrolled into view.
        If _doShowBusy Then Return

        _doShowBusy = True

        If Not SyntaxEditorMain.Document.SpanIndicatorLayers.Item("Current statement") Is Nothing Then

            Try

                Dim si As ActiproSoftware.SyntaxEditor.SpanIndicator = SyntaxEditorMain.Document.SpanIndicatorLayers.Item("Current statement").Item(0)
                Dim textrange As ActiproSoftware.SyntaxEditor.TextRange = si.TextRange

                SyntaxEditorMain.Document.SpanIndicatorLayers.Item("Current statement").Clear()
                AddSpanIndicator("Current statement", 300, New CustomSpanIndicatorBusy, textrange)
                SyntaxEditorMain.SelectedView.EnsureVisible(textrange.StartOffset, False)

            Catch ex As Exception

                ' ignore me..is obsolete

            End Try


        End If


    End Sub

    Public Delegate Sub _ButtonState_Suspend()
    <DoNotObfuscate()> _
    Friend Sub ButtonState_Suspend()
        ' Queues the suspended state on the control's thread without waiting.
        Me.BeginInvoke(New _ButtonState_Suspend(AddressOf PRV_ButtonState_Suspend))
    End Sub

    Sub PRV_ButtonState_Suspend()
        ' Run is disabled and Cancel enabled during the pause. The red status message is shown,
        ' and the editor is re-enabled and focused.
        _toCursor = -1
        With Me
            .ButtonItemRun.Enabled = False
            .ButtonItemCancel.Enabled = True
            WriteStatus(My.Resources.Messages.debugStatus4, 2)
        End With

        SyntaxEditorMain.Enabled = True
        SyntaxEditorMain.Focus()
    End Sub

    Public Delegate Sub _ButtonState_Step()
    <DoNotObfuscate()> _
    Friend Sub ButtonState_Step()
        ' Skips a disposed control, because BeginInvoke fails once the control is disposed; any
        ' other failure is logged.
        If Not Me Is Nothing AndAlso Not Me.IsDisposed Then
            Try
                Me.BeginInvoke(New _ButtonState_Step(AddressOf PRV_ButtonState_Step))
            Catch ex As Exception

                CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
            End Try

        End If
    End Sub

    Public Delegate Sub _ButtonState_StepNoDebug()

    Sub PRV_ButtonState_Step()

        Dim message As String

        With Me
            .ButtonItemRun.Enabled = False
            .ButtonItemCancel.Enabled = True

            ' The check runs before debugState is set to active below. DoSyntaxCheck returns early
            ' unless the state is inactive, so this order lets the first step check the document.
            If SyntaxCheckToolStripMenuItem.Checked Then
                UserControlErrorList1.ErrorOn = True
                DoSyntaxCheck()
            Else
                UserControlErrorList1.ErrorOn = False
            End If

            message = ""

            WriteStatus(My.Resources.Messages.debugStatus2 & message, 3)

        End With

        PlusHost.main.debugState = PlusHost.main.Enumdebugstate.active


    End Sub

    ''' <summary>
    ''' Used by ShowMenu when another editor is being debugged: only Run and Cancel change.
    ''' </summary>
    Sub PRV_ButtonState_StepNoDebug()

        With Me
            .ButtonItemRun.Enabled = False
            .ButtonItemCancel.Enabled = True
        End With

    End Sub

    ''' <summary>
    ''' Calls itself through Invoke when off the control's thread, waiting until the reset is done.
    ''' </summary>
    Public Sub _ResetRunButtons()

        If Me.InvokeRequired Then
            Me.Invoke(New __ResetRunButtons(AddressOf _ResetRunButtons))
        Else

            _toCursor = -1
            With Me
                .ButtonItemRun.Enabled = True
                .ButtonItemCancel.Enabled = False
            End With

            ' After a selection run, background shading is removed and each line's margin color is
            ' taken back from _linecolors by index. A line whose index falls outside the saved
            ' array fails alone and is logged.
            If _isSelectionRun Then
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

            ' Puts back the document's real file name that the run swapped for the temporary one.
            If _iscopyscript Then

                _ismodifiedscript = False
                SyntaxEditorMain.Document.Filename = _isOldFileName
                _isOldFileName = ""
                _iscopyscript = False

            End If

            PlusHost.main.debugControl = Nothing


            ' Runs the check whether or not the menu item is checked, because DoSyntaxCheck tests
            ' only its block flag and the debug state.
            DoSyntaxCheck()

        End If

    End Sub
    Public Delegate Sub __ResetRunButtons()

    ''' <summary>
    ''' Raised by the host when a run in the console ends: Run is enabled again.
    ''' </summary>
    Private Sub _host_onExecutionEnd() Handles _parent.onExecutionEnd
        _ResetRunButtons()
    End Sub

    ''' <summary>
    ''' Reports _isExecuting.
    ''' </summary>
    Friend Function isRunning() As Boolean

        Return _isExecuting

    End Function

    Friend Sub cancelExecution()

    End Sub

    Friend Sub WriteStatus(ByVal text As String)
        ' Pipes become spaces and the text is shown in red; for example "a|b" shows as "a b".
        text = text.Replace("|", " ")
        WriteStatus(text, 2)
    End Sub

    Public Delegate Sub _WriteStatus(ByVal text As String, ByVal color As Integer, ByVal toolTip As String)

    Friend Sub WriteStatus(ByVal text As String, ByVal color As Integer, Optional ByVal toolTip As String = "")

        ' Calls itself through Invoke when off the control's thread. Text is cut to 50 characters
        ' plus "..." only when a tooltip is given; for example, 60 characters become 53.
        If Me.InvokeRequired Then

            Me.Invoke(New _WriteStatus(AddressOf WriteStatus), New Object() {text, color, toolTip})

        Else

            If toolTip <> "" AndAlso text.Length > 50 Then
                text = text.Substring(0, 50) & "..."
            End If

            ' Text and color are stored even when there is no parent form, so ShowMenu can replay
            ' them later.
            _statustext = text
            _statuscolor = color

            Dim mainForm As PSPlusApp = CType(ParentForm, PSPlusApp)

            If Not mainForm Is Nothing Then
                ' Unchanged text returns early, so a repeat call with a new color does not recolor
                ' the label.
                If mainForm.LabelStatus.Text = text Then
                    Return
                End If
                mainForm.LabelStatus.Text = text

                If color = 1 Then
                    mainForm.LabelStatus.ForeColor = System.Drawing.Color.DarkBlue
                ElseIf color = 2 Then
                    mainForm.LabelStatus.ForeColor = System.Drawing.Color.Red
                ElseIf color = 3 Then
                    mainForm.LabelStatus.ForeColor = System.Drawing.Color.Green
                End If
                mainForm.LabelStatus.Refresh()
            End If

        End If

    End Sub

    Public Delegate Sub _ShowErrTooltip(ByVal message As String, ByVal line As Integer, ByVal offset As Integer, ByVal positionalmessage As String, ByVal errlength As Integer)
    Friend Sub ShowErrTooltip(ByVal message As String, ByVal line As Integer, ByVal offset As Integer, ByVal positionalmessage As String, ByVal errlength As Integer)

        If Me.InvokeRequired Then
            Me.Invoke(New _ShowErrTooltip(AddressOf ShowErrTooltip), New Object() {message, line, offset, positionalmessage, errlength})

        Else

            ' Puts the message in the status bar with the positional message in its tooltip. The
            ' zero-based line index and the column are then used to place a balloon and a
            ' squiggle.
            WriteStatus(message, 2, positionalmessage & vbCrLf & message)

            Dim bColoumn As UInt32 = 0
            Try

                ' The column is offset minus 1; for example, offset 5 gives column 4. An offset of
                ' 0 or less does not fit UInt32, so the Catch reads the third ":"-separated field
                ' of the positional message's second line and subtracts 1. For example, "At line:3
                ' char:7" gives ["At line", "3 char", "7"] and column 6.
                bColoumn = offset - 1
            Catch ex As Exception
                Try
                    Dim t() As String = positionalmessage.Split(vbLf)
                    Dim t1() As String = t(1).Split(":")
                    bColoumn = CInt(t1(2)) - 1
                Catch ex1 As Exception
                    CLog.WriteLog("Error :" & ex1.Message & vbCrLf & ex1.Source & vbCrLf & ex1.StackTrace)
                End Try
            End Try
            SyntaxEditorMain.Document.LineIndicators.Clear("syntaxerror")
            Try


                ' The error offset is the line's start offset plus the column. That position is
                ' scrolled into view, and its character bounds place the tooltip at its lower
                ' right.
                Dim newpos As Integer = SyntaxEditorMain.Document.Lines.Item(line).StartOffset + bColoumn
                SyntaxEditorMain.SelectedView.EnsureVisible(newpos, True)

                Dim tippos As System.Drawing.Rectangle = SyntaxEditorMain.SelectedView.GetCharacterBounds(newpos)

                If ToolTip1.Active Then
                    ToolTip1.Hide(SyntaxEditorMain)
                End If

                ' A new balloon tooltip is built for each error, titled "Runtime Error" with the
                ' error icon. The message is wrapped by ShortenTip and shown, then the tip is
                ' activated and shown again for 8000 milliseconds.
                ToolTip1.Dispose()
                ToolTip1 = New System.Windows.Forms.ToolTip
                ToolTip1.Active = False
                ToolTip1.IsBalloon = True
                ToolTip1.ToolTipTitle = "Runtime Error"
                ToolTip1.ToolTipIcon = System.Windows.Forms.ToolTipIcon.Error

                message = ShortenTip(message)
                ToolTip1.Show(message, SyntaxEditorMain, tippos.Right, tippos.Bottom)
                ToolTip1.Active = True
                ToolTip1.Show(message, SyntaxEditorMain, tippos.Right, tippos.Bottom, 8000)
            Catch ex As Exception

                CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
            End Try

            Try

                ' The squiggle starts at the same offset and spans errlength characters. It has
                ' its own Try, so a tooltip failure does not stop it from being drawn.
                AddSquiggleLine(SyntaxEditorMain.Document.Lines.Item(line).StartOffset + bColoumn, errlength)

            Catch ex As Exception

                CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)


            End Try

        End If

    End Sub


    End Class
