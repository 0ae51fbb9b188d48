' Handles keyboard input and IntelliPrompt events for the script editor, as part of the partial
' PSEditorControl class. KeyDown is the central path: Ctrl+Space expands quick-click code,
' snippets or completion; Enter runs auto-correction; F5 runs or continues; Ctrl+Shift+Enter sends
' text to the console. Two-key chords such as Ctrl+K,C depend on the _isCtrlK and _isCtrlM fields,
' which persist between keystrokes. The trigger and member-list handlers check the tokens around
' the caret before calling languageHelper.DoTrigger. The step helpers clear the "Current
' statement" highlight, update button state and disable the editor while the host resumes.
Imports System.ComponentModel
Imports ActiproSoftware.SyntaxEditor
Imports PSP.Components
Imports DevComponents.DotNetBar

Partial Friend Class PSEditorControl
    Inherits UserControlEditorBase

#Region " Key Handlers "
    ''' <summary>
    ''' Chord state lives in _isCtrlK/_isCtrlM across calls, while reIsCtrlK/reIsCtrlM record only
    ''' whether this keystroke armed a prefix. The reset at the end clears any prefix not re-armed
    ''' here, so a chord works only when its second key is the very next key pressed.
    ''' </summary>
    Public Overrides Sub SyntaxEditorMain_KeyDown(sender As Object, e As KeyEventArgs)
        ' Any keystroke dismisses a visible tooltip before other handling.
        If ToolTip1.Active Then
            ToolTip1.Hide(SyntaxEditorMain)
        End If

        Dim reIsCtrlK As Boolean = False
        Dim reIsCtrlM As Boolean = False

        Try
            ' These compare ModifierKeys for equality, so each flag means that exact combination;
            ' Ctrl+Alt, for example, sets none of them.
            Dim isShift As Boolean = ModifierKeys = Keys.Shift
            Dim isCtrl As Boolean = ModifierKeys = Keys.Control
            Dim isCtrlShift As Boolean = ModifierKeys = (Keys.Control Or Keys.Shift)

            ' Completion, snippet and auto-correct features run only when nothing is selected; the
            ' Select Case further down runs either way.
            If SyntaxEditorMain.SelectedView.SelectedText = "" Then
                If e.KeyCode = Keys.Space And isCtrl Then
                    Dim cCode As String = ""
                    ' The lookup key is the lowercased current word. If it maps to code,
                    ' SelectBlockToPreviousWord selects that word and assigning SelectedText
                    ' replaces it with the code.
                    If QuickClickShortcutRef.ContainsKey(SyntaxEditorMain.SelectedView.GetCurrentWordText.ToLower) Then
                        _mainapp.GetQuickClickCode(QuickClickShortcutRef(SyntaxEditorMain.SelectedView.GetCurrentWordText.ToLower), cCode)

                        ' An empty result marks the shortcut as stale, so it is removed from both
                        ' dictionaries and the key press falls through to the snippet and
                        ' completion checks below.
                        If cCode <> "" Then
                            SyntaxEditorMain.SelectedView.Selection.SelectBlockToPreviousWord()
                            SyntaxEditorMain.SelectedView.SelectedText = cCode
                            e.Handled = True
                            ' Exit Sub skips the reset at the end of the method, so the chord
                            ' flags are cleared here instead.
                            _isCtrlK = False
                            _isCtrlM = False
                            Exit Sub
                        Else
                            Try
                                ' QuickClickShortcut is keyed by the mapped value, so it must be
                                ' removed before the reference entry that supplies that value; if
                                ' it throws, the second removal is skipped and only a log line is
                                ' written.
                                QuickClickShortcut.Remove(QuickClickShortcutRef(SyntaxEditorMain.SelectedView.GetCurrentWordText.ToLower))
                                QuickClickShortcutRef.Remove(SyntaxEditorMain.SelectedView.GetCurrentWordText.ToLower)
                            Catch ex As Exception
                                CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
                            End Try
                        End If
                    End If
                End If

                ' Snippets are tried after quick-click. When one matches, the ElseIf chain skips
                ' the IntelliPrompt completion branch for this Ctrl+Space.
                If e.KeyCode = Keys.Space And isCtrl AndAlso SyntaxEditorMain.IntelliPrompt.CodeSnippets.CheckForCodeSnippetShortcut(_PSCodeSnippets) = True Then
                    e.Handled = True
                ElseIf e.KeyData = Keys.Enter Then
                    'beautifyer :D
                    If UserSettingValues.GetUserSettingBoolean(UserSettingValues.settingprops.AutoCorrectSyntaxErrors) = True AndAlso SyntaxEditorMain.IntelliPrompt.MemberList.Visible = False Then
                        ' This branch is reached only for a bare Enter, because KeyData includes
                        ' modifiers; auto-correction also waits while the member list is open.
                        Try
                            ' Blank lines are not auto-corrected.
                            If SyntaxEditorMain.SelectedView.CurrentDocumentLine.Text.Trim <> "" Then
                                ' _blocksyntaxcheck stays True only while the auto-correct loop
                                ' runs, and the catch resets it so a failure cannot leave it set.
                                _blocksyntaxcheck = True
                                Dim tCount As Integer = 0
                                position = New DocumentPosition
                                ' AutoCompleteCharacters is called while it returns True, at most
                                ' six times: once tCount reaches 7 the AndAlso stops before
                                ' calling it.
                                Do
                                    tCount += 1
                                Loop While tCount <= 6 AndAlso AutoCompleteCharacters() = True
                                _blocksyntaxcheck = False
                            End If
                        Catch ex As Exception
                            _blocksyntaxcheck = False
                        End Try
                    End If

#Region " IntelliPrompt Tab key "
                ElseIf e.KeyCode = Keys.Space And isCtrl Then
                    ' The cursor shows busy while DoTrigger builds the completion list and is
                    ' restored afterwards.
                    Cursor = Cursors.AppStarting

                    ' Only the last character of the current word matters. For a word ending in
                    ' "@", the "@" is deleted with Backspace and passed to DoTrigger; any other
                    ' ending is passed as an empty string.
                    Dim lastchar As String = SyntaxEditorMain.SelectedView.GetCurrentWordText()
                    If lastchar.Length > 0 Then
                        lastchar = lastchar.Substring(lastchar.Length - 1)

                        Select Case lastchar
                            Case Is = "!", Is = "^", Is = "&", Is = "@", Is = "%"
                                SyntaxEditorMain.SelectedView.Backspace()
                            Case Else
                                lastchar = ""
                        End Select
                    End If

                    languageHelper.DoTrigger("tab", SyntaxEditorMain, _memberlist, lastchar, _quoteText)

                    e.Handled = True
                    Cursor = Cursors.Default

#End Region

                End If
            End If

            ' The shortcuts below apply whether or not text is selected.
            Select Case e.KeyCode
                Case Is = Keys.F5
                    ' Shift+F5 cancels a running script. Otherwise F5 runs the script if Run is
                    ' enabled, or continues from a break if Continue is. F5 is marked handled in
                    ' every case.
                    If e.Shift AndAlso GlobalVars.isScriptExecuting Then
                        e.Handled = True
                        cancelExecution()
                    ElseIf ButtonItemRun.Enabled Then
                        Cmd_RunScript(run_options.normal, run_range.all)
                    ElseIf ButtonItemContinue.Enabled Then
                        DoStepContinue()
                    End If

                    e.Handled = True
                ' The first Ctrl+K only arms the chord; a following K, with or without Ctrl,
                ' toggles a bookmark.
                Case Is = Keys.K
                    If _isCtrlK = True Then
                        e.Handled = True
                        ToggleBookmark()
                        _isCtrlK = False
                        reIsCtrlK = False
                        e.SuppressKeyPress = True
                    Else
                        If isCtrl Then
                            _isCtrlK = True
                            reIsCtrlK = True
                        End If
                    End If
                ' N, P, L, C and U act only when the previous key was Ctrl+K. They never set
                ' reIsCtrlK, so the chord is cleared at the end either way.
                Case Is = Keys.N
                    If _isCtrlK = True Then
                        e.Handled = True
                        MoveNextBookmark()
                        _isCtrlK = False
                        e.SuppressKeyPress = True
                    End If
                Case Is = Keys.P
                    If _isCtrlK = True Then
                        e.Handled = True
                        MovePrevBookmark()
                        _isCtrlK = False
                        e.SuppressKeyPress = True
                    End If
                ' L completes both Ctrl+K,L and Ctrl+M,L; when Ctrl+K is armed it takes
                ' precedence.
                Case Is = Keys.L
                    If _isCtrlK = True Then
                        e.Handled = True
                        ClearAllBookmarks()
                        _isCtrlK = False
                        e.SuppressKeyPress = True
                    ElseIf _isCtrlM = True Then
                        e.Handled = True
                        ToggleOutlining(True)
                        _isCtrlM = False
                        e.SuppressKeyPress = True
                    End If
                Case Is = Keys.C
                    If _isCtrlK = True Then
                        e.Handled = True
                        CommentLine()
                        _isCtrlK = False
                        e.SuppressKeyPress = True
                    End If
                Case Is = Keys.U
                    If _isCtrlK = True Then
                        e.Handled = True
                        UncommentLine()
                        _isCtrlK = False
                        e.SuppressKeyPress = True
                    End If
                ' Ctrl+M,M consumes the chord with no other action.
                Case Is = Keys.M
                    If _isCtrlM = True Then
                        e.Handled = True
                        _isCtrlM = False
                        reIsCtrlM = False
                        e.SuppressKeyPress = True
                    Else
                        If isCtrl Then
                            _isCtrlM = True
                            reIsCtrlM = True
                        End If
                    End If
                Case Is = Keys.O
                    If _isCtrlM = True Then
                        e.Handled = True
                        ToggleOutlining(False)
                        _isCtrlM = False
                        e.SuppressKeyPress = True
                    End If
                ' Only Ctrl+Tab (indent) and Ctrl+Shift+Tab (outdent) are intercepted; a plain Tab
                ' is left to the editor.
                Case Is = Keys.Tab
                    If isCtrl Then
                        e.Handled = True
                        IndentLines()
                    ElseIf isCtrlShift Then
                        e.Handled = True
                        OutdentLines()
                    End If

                Case Is = Keys.Right
                    If SyntaxEditorMain.SelectedView.SelectedText = "" Then
                        Exit Select
                    End If

                    If e.Shift And e.Control Then
                        If SyntaxEditorMain.SelectedView.Selection.Mode = SelectionModes.Block Then
                            Dim ln() As String = SyntaxEditorMain.SelectedView.SelectedText.Split(ControlChars.Lf)
                            For Each l As String In ln
                                If l.Contains(ControlChars.Tab) Then

                                End If
                            Next

                        End If

                    End If
                ' Ctrl+Shift+Enter sends code to the console. With no selection the current line
                ' is sent after releasing the host; otherwise the selected text is sent and the
                ' selection collapsed. Both branches set isScriptExecuting before sending.
                Case Is = Keys.Enter
                    If isCtrlShift Then
                        'this is the largest user experience enhancement ever done...
                        Try
                            If SyntaxEditorMain.SelectedView.SelectedText = "" Then
                                _mainapp.PlusHost1.ReleaseHost()
                                NativeAPI.Native.SendVKCode(27, &H1)
                                GlobalVars.isScriptExecuting = True
                                _mainapp.ct.SendTextToConsole(SyntaxEditorMain.SelectedView.CurrentDocumentLine.Text, True)
                            Else
                                e.Handled = True
                                _mainapp.ct.SendEsc()
                                GlobalVars.isScriptExecuting = True
                                _mainapp.ct.SendTextToConsole(SyntaxEditorMain.SelectedView.SelectedText, True)
                                SyntaxEditorMain.SelectedView.Selection.Collapse()
                            End If
                        Catch ex As Exception
                            CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
                        End Try
                    End If
            End Select
        Catch ex As Exception
            ' Errors are only logged, so the chord reset below still runs.
            CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
        End Try

        ' This clears prefixes armed by an earlier keystroke unless this key re-armed them.
        If reIsCtrlK = False Then
            _isCtrlK = False
        End If
        If reIsCtrlM = False Then
            _isCtrlM = False
        End If
    End Sub

#End Region

#Region " helper functions "

    ''' <summary>
    ''' StepOut sets the StepOut resume action, restores _waitSource from _previousSource and raises
    ''' the step-out and exit flags before sending "exit" to the parent, so that state is already in
    ''' place when the command runs. The editor stays disabled until the next break re-enables it.
    ''' </summary>
    Friend Sub StepOut()
        GlobalVars.PSBreakPointAction = System.Management.Automation.DebuggerResumeAction.StepOut
        _waitSource = _previousSource

        GlobalVars._stepOut = True

        PRV_ButtonState_Step()

        PlusHost.main._isExit = True

        ' The indicator layer is looked up by name and cleared only if it exists.
        If SyntaxEditorMain.Document.SpanIndicatorLayers("Current statement") IsNot Nothing Then
            SyntaxEditorMain.Document.SpanIndicatorLayers("Current statement").Clear()
        End If

        SyntaxEditorMain.Refresh()
        SyntaxEditorMain.Enabled = False

        _parent.RunCommand("exit")

    End Sub

#End Region

    ''' <summary>
    ''' Any selection cancels the trigger. Each case below can exit early to suppress the popup;
    ''' reaching the end of the Select fires DoTrigger with the lowercased key.
    ''' </summary>
    Private Sub SyntaxEditorMain_TriggerActivated(sender As Object, e As TriggerEventArgs) Handles SyntaxEditorMain.TriggerActivated
        If SyntaxEditorMain.SelectedView.SelectedText <> "" Then Exit Sub
        Select Case e.Trigger.Key
            ' The token two reads back must be ":" and the one before it "]", matching text such
            ' as [Math]::. A read failure ends the handler silently.
            Case Is = "statics"
                Try
                    Dim stream As TokenStream = SyntaxEditorMain.Document.GetTokenStream(SyntaxEditorMain.SelectedView.GetCurrentToken)
                    Dim token As TokenBase = CType(stream.ReadReverse, TokenBase)
                    token = CType(stream.ReadReverse, TokenBase)
                    If SyntaxEditorMain.Document.GetTokenText(token) <> ":" Then
                        Exit Sub
                    End If
                    token = CType(stream.ReadReverse, TokenBase)
                    If SyntaxEditorMain.Document.GetTokenText(token) <> "]" Then
                        Exit Sub
                    End If
                Catch ex As Exception
                    Exit Sub
                End Try
            ' Object-member completion is suppressed when the token two reads back is a number (as
            ' in "1."), another "." or whitespace. Errors here are only logged, so the trigger
            ' still fires.
            Case Is = "objectmember"
                Try
                    Dim stream As TokenStream = SyntaxEditorMain.Document.GetTokenStream(SyntaxEditorMain.SelectedView.GetCurrentToken)
                    Dim token As TokenBase = CType(stream.ReadReverse, TokenBase)
                    token = CType(stream.ReadReverse, TokenBase)
                    Dim symbol As String = SyntaxEditorMain.Document.GetTokenText(token)
                    If IsNumeric(symbol) Then Exit Sub
                    If symbol = "." Then Exit Sub
                    If symbol.Trim = "" Then Exit Sub
                Catch ex As Exception
                    CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
                End Try
            ' Walks backward token by token and fires only on reaching a token whose ID is None.
            ' Hitting the document start, a newline, whitespace, a variable scope or a version
            ' hint cancels the trigger. If the first token starts at offset 0, the loop body never
            ' runs and the trigger fires. Exceptions are logged, and the trigger still fires.
            Case Is = "autocomplete2"
                Try
                    Dim stream As TokenStream = SyntaxEditorMain.Document.GetTokenStream(SyntaxEditorMain.SelectedView.GetCurrentToken)
                    Dim token As TokenBase = CType(stream.ReadReverse, TokenBase)
                    Dim i As Boolean = True
                    Do While (i = True And token.StartOffset = 0) = False
                        i = False

                        If token.StartOffset <= 0 Then Exit Sub
                        If token.ID = PSSyntaxTokenKeys.None Then Exit Do
                        If token.ID = PSSyntaxTokenKeys.NewLine OrElse token.ID = PSSyntaxTokenKeys.Whitespace Then Exit Sub
                        If token.ID = PSSyntaxTokenKeys.VariableScope Then Exit Sub
                        If token.ID = PSSyntaxTokenKeys.VersionHint Then Exit Sub

                        token = CType(stream.ReadReverse, TokenBase)
                    Loop
                Catch ex As Exception
                    CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
                End Try
        End Select
        ' The wait cursor covers the DoTrigger call.
        Cursor = Cursors.WaitCursor
        languageHelper.DoTrigger(e.Trigger.Key.ToLower, SyntaxEditorMain, _memberlist, "", _quoteText)
        Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Its parameters fit the System.Reflection.MemberFilter delegate, so it can serve as the
    ''' filter for Type.FindMembers. It matches a member whose name equals the search object's
    ''' string form exactly, case included.
    ''' </summary>
    Public Shared Function DelegateToSearchCriteria(objMemberInfo As System.Reflection.MemberInfo,
                           objSearch As Object) As Boolean

        If (objMemberInfo.Name.ToString() = objSearch.ToString()) Then
            Return True
        Else
            Return False
        End If
    End Function

#Region " Intelliprompt Data packer "

    ''' <summary>
    ''' An accepted item tagged "i" chains straight into another "tab" completion. DoEvents lets the
    ''' closing list finish first; any other tag does nothing.
    ''' </summary>
    Private Sub SyntaxEditorMain_IntelliPromptMemberListClosed(ByVal sender As Object, ByVal e As CancelEventArgs) Handles SyntaxEditorMain.IntelliPromptMemberListClosed
        If e.Cancel = True Then Exit Sub
        If _memberlist.SelectedItem.Tag Is Nothing = False Then
            Select Case _memberlist.SelectedItem.Tag
                Case Is = Nothing
                    'nothing special
                Case Is = "i"
                    Application.DoEvents()
                    languageHelper.DoTrigger("tab", SyntaxEditorMain, _memberlist, "", "")
                Case Else
                    'nothing special
            End Select
        End If
    End Sub
#End Region

#Region " Intelliprompt TypeLib fix "
    'from version5 forward MS does not feed Ap with proper data anymore (well for parameter name infos)
    'here i lookup the data myself.
    Private Sub SyntaxEditorMain_IntelliPromptParameterInfoParameterIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles SyntaxEditorMain.IntelliPromptParameterInfoParameterIndexChanged
        ' This runs only while parameter info is visible for a FuncDef context.
        If SyntaxEditorMain.IntelliPrompt.ParameterInfo.Visible And TypeOf (SyntaxEditorMain.IntelliPrompt.ParameterInfo.Context) Is EditorSnapin.FuncDef Then
            Dim d As EditorSnapin.FuncDef
            Dim tNumOfParams As Integer = 0
            Dim trange As TextRange
            ' The range used for counting is cut off just past the end of the caret's line. For
            ' example, a range of 10 to 80 on a line ending at 50 becomes 10 to 51.
            If SyntaxEditorMain.IntelliPrompt.ParameterInfo.ValidTextRange.EndOffset > SyntaxEditorMain.Document.Lines.Item(SyntaxEditorMain.Caret.DocumentPosition.Line).EndOffset Then
                trange = New TextRange(SyntaxEditorMain.IntelliPrompt.ParameterInfo.ValidTextRange.StartOffset, SyntaxEditorMain.Document.Lines.Item(SyntaxEditorMain.Caret.DocumentPosition.Line).EndOffset + 1)
            Else
                trange = SyntaxEditorMain.IntelliPrompt.ParameterInfo.ValidTextRange
            End If
            Try
                ' The argument count comes from splitting the trimmed range text; if parsing
                ' throws, the count stays 0.
                tNumOfParams = TypeLib.SplitDefinitions(SyntaxEditorMain.Document.GetSubstring(trange).Trim).Length
            Catch ex As Exception
                CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
            End Try

            ' Ensure receives the current overload index and the argument count, and its result
            ' becomes the selected overload.
            d = CType(SyntaxEditorMain.IntelliPrompt.ParameterInfo.Context, EditorSnapin.FuncDef)
            SyntaxEditorMain.IntelliPrompt.ParameterInfo.SelectedIndex = d.Ensure(
                SyntaxEditorMain.IntelliPrompt.ParameterInfo.SelectedIndex,
                tNumOfParams)
            ' The selected overload's info text is rebuilt for the current parameter index, then
            ' MeasureAndResize refits the popup at its present location.
            SyntaxEditorMain.IntelliPrompt.ParameterInfo.Info(SyntaxEditorMain.IntelliPrompt.ParameterInfo.SelectedIndex) =
                TypeLib.GetQuickInfoForFunctionDeclaration(SyntaxEditorMain,
                    d,
                    SyntaxEditorMain.IntelliPrompt.ParameterInfo.ParameterIndex,
                    SyntaxEditorMain.IntelliPrompt.ParameterInfo.SelectedIndex)
            SyntaxEditorMain.IntelliPrompt.ParameterInfo.MeasureAndResize(SyntaxEditorMain.IntelliPrompt.ParameterInfo.Bounds.Location)
        End If


    End Sub
#End Region

#Region " step control functions "
    ''' <summary>
    ''' DoNextBreak clears the current-statement highlight, releases the host to run to the next
    ''' break, and disables the editor until then.
    ''' </summary>
    <DoNotObfuscate()>
    Friend Sub DoNextBreak()
        If SyntaxEditorMain.Document.SpanIndicatorLayers("Current statement") IsNot Nothing Then
            SyntaxEditorMain.Document.SpanIndicatorLayers("Current statement").Clear()
        End If

        _parent.ReleaseHost()
        PRV_ButtonState_Step()
        SyntaxEditorMain.Enabled = False
    End Sub

    ''' <summary>
    ''' This reports the control's own _isExecuting field, not GlobalVars.isScriptExecuting.
    ''' </summary>
    Friend Function isRunning() As Boolean
        Return _isExecuting
    End Function

#End Region

End Class
