' Starts the editor's PowerShell document in the host and manages the editor's bookmarks,
' breakpoints and debugger buttons. Cmd_RunScript checks that the file can be saved, then saves
' the document or writes a temporary script. It sets $DebugPreference and the debug state, then
' passes one command to the host through _parent.RunCommand or ExecuteStatement. Shared fields
' such as _haltOnNextStep, _toCursor, _stepover and _doShowBusy are read and reset by isPausedStep
' and isBreakpointLine, so those reads change state. Button-state and busy-marker methods are
' marshalled onto the UI thread with BeginInvoke. Each bookmark method that changes indicators
' ends by refreshing the bookmark panel.
Imports PSP.Components.PlusHost
Imports System.Management.Automation
Imports System.Timers
Imports System.IO
Imports System.Text
Imports System.Threading
Imports System.Collections.ObjectModel
Imports System.Collections.Generic
Imports System.Text.RegularExpressions
Imports System.Linq
Imports PSP.Components.EditorSnapin
Imports ActiproSoftware.SyntaxEditor
Imports DevComponents.DotNetBar

Partial Class PSEditorControl
    Inherits UserControlEditorBase

    ''' <summary>
    ''' Validates the target, prepares the editor, saves or writes the code to run, sets debugger
    ''' state and hands a single command to the host. Every early exit after painting is suspended
    ''' restores the buttons and resumes painting.
    ''' </summary>
    Public Overrides Sub Cmd_RunScript(ByVal options As UserControlEditorBase.run_options, Optional ByVal range As UserControlEditorBase.run_range = run_range.all)

        Dim RibbonControl As DevComponents.DotNetBar.RibbonControl = CType(_parent.GetRibbonControl, DevComponents.DotNetBar.RibbonControl)

        ' Holding Ctrl while asking for a full run turns it into a selection run. Other ranges are
        ' left unchanged.
        If range = UserControlEditorBase.run_range.all AndAlso (Control.ModifierKeys = Keys.Control) Then range = UserControlEditorBase.run_range.selection

        Dim fileref As String
        Dim selCode As String

        ' Nothing runs before the form has finished loading.
        If _formloaded = False Then Exit Sub
        ' Records whether SuspendPainting is in effect, so the Catch block resumes painting only
        ' when it is still suspended.
        Dim suspended As Boolean = False

        Try
            fileref = Me.SyntaxEditorMain.Document.Filename
            Dim mch As Boolean = SyntaxEditorMain.Document.Modified

            ' Only full runs of a document that already has a path are checked against the disk.
            ' Partial runs go to a temporary file, so the document's own path does not have to be
            ' writable.
            If fileref <> "" AndAlso range = run_range.all Then
                Dim fiPath As New IO.FileInfo(fileref)
                If fiPath.Exists = True Then
                    If mch Then
                        ' A file that exists and has unsaved changes cannot be saved first if it
                        ' is read-only, so the run stops.
                        If fiPath.IsReadOnly Then
                            MessageBoxEx.Show("You are attempting to run:" & vbCrLf & fiPath.FullName & vbCrLf & vbCrLf & "This file has been modified but can’t be saved back to the current path. We need to save it in order to Run it." & vbCrLf & vbCrLf & "File access problem detected. Save the file to another location before running it again.", "Run Scripts", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            Exit Sub
                        End If
                    End If
                Else
                    ' The file is gone, so its directory is tested instead. Result 0 always stops
                    ' the run, result 1 stops it only when there are unsaved changes, and any
                    ' other result lets it continue.
                    Dim fiDirectory As System.IO.DirectoryInfo = New DirectoryInfo(fiPath.Directory.ToString)
                    Select Case TestPathPermission(fiDirectory.FullName)
                        Case 0
                            MessageBoxEx.Show("You are attempting to run:" & vbCrLf & fiPath.FullName & vbCrLf & vbCrLf & "Directory does not exist or is inaccessible. Save the file to another location before running it again.", "Run Scripts", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            Exit Sub
                        Case 1
                            If mch Then
                                MessageBoxEx.Show("You are attempting to run:" & vbCrLf & fiPath.FullName & vbCrLf & vbCrLf & "This file has been modified but can’t be saved back to the current path. We need to save it in order to Run it." & vbCrLf & vbCrLf & "File access problem detected. Save the file to another location before running it again.", "Run Scripts", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                Exit Sub
                            End If
                    End Select
                End If
            End If

            ' Clears tooltips, snippets and completion popups so that none stay open over an
            ' editor that may be disabled below.
            If ToolTip1.Active Then
                ToolTip1.Hide(SyntaxEditorMain)
            End If
            _skipmodification = False

            'cancel code snippet if active
            If SyntaxEditorMain.IntelliPrompt.CodeSnippets.IsActive Then
                SyntaxEditorMain.IntelliPrompt.CodeSnippets.Cancel()
                SyntaxEditorMain.SelectedView.Selection.Collapse()
            End If

            'clear completion list if showing
            If SyntaxEditorMain.IntelliPrompt.MemberList.Visible Then SyntaxEditorMain.IntelliPrompt.MemberList.Abort()
            If SyntaxEditorMain.IntelliPrompt.ParameterInfo.Visible Then SyntaxEditorMain.IntelliPrompt.ParameterInfo.Hide()

            ' Resets the stepping state so a new run starts with no pending halt, no remembered
            ' source and no step-out. isPausedStep reads _haltOnNextStep.
            _haltOnNextStep = 0
            _lastSource = ""
            _previousSource = ""
            _waitSource = ""
            _stepOut = False

            ' In debug mode the editor is disabled while the script runs. PRV_ButtonState_Suspend
            ' enables it again when execution pauses.
            If ButtonItemDebug.Checked Then
                PRV_ButtonState_Step()
                SyntaxEditorMain.Enabled = False
            Else
                PRV_ButtonState_StepNoDebug()
            End If

            If fileref Is Nothing Then fileref = ""

            ' Painting is suspended while the selection changes and lines are recoloured. Every
            ' exit below resumes it, either directly or through the Catch block.
            SyntaxEditorMain.SuspendPainting()
            suspended = True

            Dim tr As ActiproSoftware.SyntaxEditor.TextRange
            ' toPosition and fromPosition are turned into a selection so that later code treats
            ' them as a selection run. For example, with the caret at offset 120 in a
            ' 500-character document, toPosition selects 0 to 120 and fromPosition selects 120 to
            ' 500.
            If range = run_range.toPosition Then
                tr = New ActiproSoftware.SyntaxEditor.TextRange(0, SyntaxEditorMain.Caret.Offset)
                SyntaxEditorMain.SelectedView.Selection.SelectRange(tr)
            ElseIf range = run_range.fromPosition Then
                tr = New ActiproSoftware.SyntaxEditor.TextRange(SyntaxEditorMain.Caret.Offset, SyntaxEditorMain.Document.Length)
                SyntaxEditorMain.SelectedView.Selection.SelectRange(tr)
            End If

            'If active document is NEW
            If fileref = "" Then
                'save the document so that we can run it
                Dim savetext As String = "The file needs to be saved before it can be executed. Save the file?"
                ' A new document has no path to run, so it must be saved first. Answering No
                ' restores the buttons, collapses the selection and resumes painting.
                Dim answer As MsgBoxResult = MessageBoxEx.Show(savetext, "Document changed" _
                    , MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                If answer = MsgBoxResult.Yes Then
                    Dim errortext As String = ""

                    ' If the save fails, the error text, if any, is shown and the editor is
                    ' returned to its idle state.
                    If PSPlusApp.SaveCurrentDoc(False, errortext) = False Then
                        If errortext <> "" Then
                            PSPlusApp.meMessageBox(errortext, "", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, False)
                        End If
                        Me.SyntaxEditorMain.Focus()
                        _ResetRunButtons()
                        SyntaxEditorMain.SelectedView.Selection.Collapse()
                        SyntaxEditorMain.ResumePainting()
                        Exit Sub
                    End If
                    ' The document takes the saved name and the previous name is kept in
                    ' _isOldFileName. mch is cleared so the save step below does not write the
                    ' file a second time.
                    fileref = SavedFileName

                    _isOldFileName = SyntaxEditorMain.Document.Filename
                    SyntaxEditorMain.Document.Modified = False
                    _ismodifiedscript = SyntaxEditorMain.Document.Modified
                    _iscopyscript = True
                    SyntaxEditorMain.Document.Filename = fileref

                    mch = False

                Else
                    'Just stop and return to normal state
                    Me.SyntaxEditorMain.Focus()
                    _ResetRunButtons()
                    SyntaxEditorMain.SelectedView.Selection.Collapse()
                    SyntaxEditorMain.ResumePainting()
                    Exit Sub
                End If
            End If

            ' In a pushed remote runspace the text runs as a script block: the whole document,
            ' unless a part is run (below).
            selCode = SyntaxEditorMain.Document.Text

            ' A full run with unsaved changes saves to the file first, so the host runs what is on
            ' screen. The Modified flag is cleared only when _iscopyscript is not set.
            If mch And range = run_range.all Then
                _isSelectionRun = False
                selCode = SyntaxEditorMain.Document.Text
                SyntaxEditorMain.Document.SaveFile(fileref, Me.Encoding, LineTerminator.CarriageReturnLineFeed)
                If Not _iscopyscript Then
                    SyntaxEditorMain.Document.Modified = False
                    mch = False
                End If
            ElseIf range <> run_range.all Then
                fileref = GetTempScriptName(nodeFullPath, ".ps1")
                Dim fs As TextWriter
                fs = New StreamWriter(fileref, False, DetectEncoding(fileref))
                For i = 0 To SyntaxEditorMain.SelectedView.Selection.StartDocumentPosition.Line - 1
                    fs.WriteLine("# discarded")
                Next
                fs.Write(SyntaxEditorMain.SelectedView.SelectedText)
                fs.Close()

                selCode = SyntaxEditorMain.SelectedView.SelectedText
                Dim startLine As Int32 = SyntaxEditorMain.SelectedView.Selection.StartDocumentPosition.Line
                Dim endLine As Int32 = SyntaxEditorMain.SelectedView.Selection.EndDocumentPosition.Line

                ' _linecolors keeps each line's original margin colour, indexed by line index, so
                ' the colours can be restored after the run. Lines outside the selection get a
                ' grey background and a red margin; lines inside get a green margin.
                ReDim _linecolors(SyntaxEditorMain.Document.Lines.Count)

                For Each line As DocumentLine In SyntaxEditorMain.Document.Lines
                    If line.Index < startLine Or line.Index > endLine Then
                        'Color inactive lines
                        line.BackColor = Color.LightGray
                        _linecolors(line.Index) = line.SelectionMarginMarkColor
                        line.SelectionMarginMarkColor = Color.Red
                    Else
                        'Mark the included lines temporarily
                        _linecolors(line.Index) = line.SelectionMarginMarkColor
                        line.SelectionMarginMarkColor = Color.LightGreen
                    End If
                Next
                ' The selection is collapsed only after its text and line range have been
                ' captured.
                SyntaxEditorMain.SelectedView.Selection.Collapse()
                _isSelectionRun = True
            End If

            ' Breakpoints are refreshed for the document's own path, even when a temporary file is
            ' what runs.
            RefreshConsoleBreakpoints(SyntaxEditorMain, SyntaxEditorMain.Document.Filename)

            SyntaxEditorMain.SelectedView.Selection.Collapse()
            SyntaxEditorMain.ResumePainting()
            suspended = False

            ' Clears any exit request left over from an earlier debug session before the new run
            ' starts.
            main.debugShouldExit = False

            Dim dbm As String = ""

            ' The debug branch is taken only when the debug button is checked and no remote
            ' runspace is pushed. Both branches save the current $DebugPreference into
            ' main._debugpreference. They then set it from _writeDebug and _writeDebugMode: mode 0
            ' gives Continue, any other mode gives Inquire, and with _writeDebug off it becomes
            ' SilentlyContinue.
            If ButtonItemDebug.Checked And GlobalVars._mainapp.PlusHost1.PSPlusHost.IsRunspacePushed = False Then
                'always turn on debugger
                main._debugpreference = _parent.ExecuteSilentReturnString("$DebugPreference")
                If PSP.Components.PlusHost.main._writeDebug Then
                    If PSP.Components.PlusHost.main._writeDebugMode = 0 Then
                        _parent.ExecuteSilent("$DebugPreference=""Continue""")
                    Else
                        _parent.ExecuteSilent("$DebugPreference=""Inquire""")
                    End If
                Else
                    _parent.ExecuteSilent("$DebugPreference=""SilentlyContinue""")
                End If

                _skipmodification = True

                dbm = My.Resources.Messages.debugStatus3

                'register debug-status
                _parent.SetDebugState(PlusAppGlobal.DebugState.STATE_DEBUG)

                ' While debugging, this editor is the debug control and there is no active IDE.
                ' The non-debug branch does the reverse: it clears the debug control and makes
                ' this editor the active IDE.
                main.activeIDE = Nothing

                main.debugControl = Me

                ' Pumps pending messages, waits 300 ms on the UI thread and pumps again, so the
                ' controls show the debug state before the command is issued.
                Application.DoEvents()
                main.debugActive = True
                'give the controls time to update
                System.Threading.Thread.Sleep(300)
                Application.DoEvents()
                _ScriptHasChanged = False
                ShowRunControls()
            Else
                'restore debug setting
                main._debugpreference = _parent.ExecuteSilentReturnString("$DebugPreference")
                If PSP.Components.PlusHost.main._writeDebug Then
                    If PSP.Components.PlusHost.main._writeDebugMode = 0 Then
                        _parent.ExecuteSilent("$DebugPreference=""Continue""")
                    Else
                        _parent.ExecuteSilent("$DebugPreference=""Inquire""")
                    End If
                Else
                    _parent.ExecuteSilent("$DebugPreference=""SilentlyContinue""")
                End If

                ' Modified is set back to mch, which the save steps above may have cleared.
                SyntaxEditorMain.Document.Modified = mch
                _parent.SetDebugState(PlusAppGlobal.DebugState.STATE_NONE)
                _parent.SetDebugControl(Nothing)

                main.activeIDE = Me

                ShowRunControls()
            End If

            ' No line has been hit yet in this run, so the last break line is reset to -1.
            main.lastBreakLine = -1

            _parent.ReleaseHost()

            _isExecuting = True
            ButtonItemDebug.Enabled = False
            ' A space is put in front of the arguments so they can be appended straight after the
            ' quoted path or script block.
            Dim args As String = _txtArgument
            If _txtArgument <> "" Then
                args = " " & _txtArgument
            End If

            ' Switching the ribbon tab only changes the display; a failure is logged and does not
            ' stop the run.
            Try
                RibbonControl.SelectedRibbonTabItem = Execution.RibbonTabItem
            Catch ex As Exception
                CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
            End Try

            isScriptExecuting = True

            ' Dot-sourcing is used when ButtonItem10 is checked or a selection is run, so the
            ' script's functions and variables stay in the caller's scope. Otherwise the call
            ' operator runs it in a child scope.
            If ButtonItem10.Checked Or _isSelectionRun Then
                WriteStatus(My.Resources.Messages.debugStatus1 & " " & dbm, 3, "")

                ' Module and manifest files are imported with -Force instead of run. In a pushed
                ' runspace this path runs nothing: the editor and its run buttons are made ready
                ' again and the user is told why.
                If fileref.ToLower.EndsWith(".psm1") Or fileref.ToLower.EndsWith(".psd1") Then
                    If GlobalVars._mainapp.PlusHost1.PSPlusHost.IsRunspacePushed = True Then
                        _isExecuting = False
                        isScriptExecuting = False
                        _ResetRunButtons()
                        MessageBoxEx.Show("You are attempting to run:" & vbCrLf & fileref & vbCrLf & vbCrLf & "A module can't be imported from the editor into a remote session. Exit the remote session before running it again.", "Run Scripts", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Exit Sub
                    Else
                        ' Single quotes are doubled to escape them inside a PowerShell
                        ' single-quoted string. For example, C:\It's.psm1 becomes 'C:\It''s.psm1'.
                        _parent.RunCommand("Import-Module '" & fileref.Replace("'", "''") & "' -force")
                    End If
                Else

                    If GlobalVars._mainapp.PlusHost1.PSPlusHost.IsRunspacePushed = True Then
                        ' In a pushed runspace the code text itself is sent, wrapped in a script
                        ' block, instead of a local file path.
                        GlobalVars._mainapp.ExecuteStatement(". {" & selCode & "}" & args, True, TreeEntry.EntryType.EmbeddedScript, TreeViewSelector.InsertMode.ConsoleExecute, "ps1", 0, "", "")
                    Else
                        _parent.RunCommand(". '" & fileref.Replace("'", "''") & "'" & args)
                    End If
                End If

                ' Both branches return as soon as the command has been handed off. The Catch block
                ' below covers only failures that happen before that point.
                Exit Sub

            Else
                WriteStatus(My.Resources.Messages.debugStatus2 & " " & dbm, 3, "")

                If GlobalVars._mainapp.PlusHost1.PSPlusHost.IsRunspacePushed = True Then
                    ' The call operator runs the script block in a child scope, in the same way as
                    ' the file run below.
                    GlobalVars._mainapp.ExecuteStatement("& {" & selCode & "}" & args, True, TreeEntry.EntryType.EmbeddedScript, TreeViewSelector.InsertMode.ConsoleExecute, "ps1", 0, "", "")
                Else
                    _parent.RunCommand("& '" & fileref.Replace("'", "''") & "'" & args)
                End If

                Exit Sub
            End If
        Catch ex As Exception
            ' Logs the failure and resumes painting if it is still suspended.
            CLog.WriteLog("Run Host: " & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
            If suspended Then SyntaxEditorMain.ResumePainting()
            ' The run did not start, for example because the file could not be saved: the editor
            ' and its run buttons are made ready again and the user is told why.
            _ResetRunButtons()
            MessageBoxEx.Show(ex.Message, "Run Scripts", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Only refreshes the colour table of the master window's ct.
    ''' </summary>
    Private Sub ShowRunControls()

        _parent.Master().ct.UpdateColorTable()

    End Sub

    ''' <summary>
    ''' Builds IntelliPrompt markup for a function signature, with the current parameter in bold.
    ''' parameterIndex is zero-based and is shifted to match the one-based Collection. For example,
    ''' index 1 bolds the second parameter. Names are escaped so markup characters in them show as
    ''' text.
    ''' </summary>
    Private Function GetQuickInfoForFunctionDeclaration1(ByVal syntaxEditor As SyntaxEditor, _
    ByVal functionDeclaration As FuncDef, ByVal parameterIndex As Integer) As String

        Dim mb As New System.Text.StringBuilder()

        ' Add icon
        mb.Append("<img src=""resource:PublicMethod"" align=""absbottom""/> ")

        ' Add keyword and function name
        mb.Append("<span style=""color: blue;"">function</span> ")
        mb.Append(String.Format("<span style=""color: teal;"">{0}</span>", IntelliPrompt.EscapeMarkupText(functionDeclaration.Name)))

        ' Open parameter group
        mb.Append("(")

        parameterIndex = parameterIndex + 1

        ' Add parameter list
        Dim parameters As Global.Microsoft.VisualBasic.Collection = functionDeclaration.Parameters
        For i As Integer = 1 To parameters.Count
            If i > 1 Then mb.Append(", ")
            If parameterIndex = i Then mb.Append("<b>")
            mb.Append(IntelliPrompt.EscapeMarkupText(CType(parameters(i), String)))
            If parameterIndex = i Then mb.Append("</b>")
        Next

        ' Close parameter group
        mb.Append(")")

        ' Show summary comment
        mb.Append("<br>")
        mb.Append(String.Format("<span style=""color: green;"">This function has {0} parameter(s).</span>", parameters.Count))

        Return mb.ToString

    End Function

    ''' <summary>
    ''' Moves the caret to the start of the next breakpoint span and scrolls it into view. The same
    ''' warning is shown when the Breakpoint layer does not exist and when no further breakpoint is
    ''' found.
    ''' </summary>
    Private Sub FindNextBreakpoint()
        Dim layer As SpanIndicatorLayer = Me.SyntaxEditorMain.Document.SpanIndicatorLayers.Item("Breakpoint")
        If layer Is Nothing Then
            MessageBoxEx.Show("No Breakpoints found", "PowerShell Script", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If

        Dim i As SpanIndicator = Me.SyntaxEditorMain.SelectedView.FindNextSpanIndicator(layer, "Breakpoint")
        If i IsNot Nothing Then
            Me.SyntaxEditorMain.SelectedView.EnsureVisible(i.TextRange.StartOffset, True)
            Me.SyntaxEditorMain.Caret.Offset = i.TextRange.StartOffset
        Else
            MessageBoxEx.Show("No Breakpoints found", "PowerShell Script", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If
    End Sub

    <DoNotObfuscate()> _
    Private Sub ToggleBookmark()
        ' Removes the bookmark from the current line if it has one; otherwise adds a bookmark at
        ' the caret's line. Either way the bookmark panel is refreshed.
        If Me.SyntaxEditorMain.SelectedView.CurrentDocumentLine.LineIndicators.Contains(BookmarkLineIndicator.DefaultName) Then
            Me.SyntaxEditorMain.SelectedView.CurrentDocumentLine.LineIndicators.Clear(BookmarkLineIndicator.DefaultName)
        Else
            Me.SyntaxEditorMain.Document.LineIndicators.Add(New BookmarkLineIndicator(), Me.SyntaxEditorMain.Caret.DocumentPosition.Line)
        End If

        GlobalVars._mainapp.UserControlBookmark1.RefreshBookmarkInfo()
    End Sub

    <DoNotObfuscate()> _
    Private Sub ToggleBookmarkEnable()
        ' Flips CanNavigateTo on the current line's bookmark and repaints. A line without a
        ' bookmark is left alone, but the panel is still refreshed.
        Dim indexOfBookmarkIndicator As Int32 = Me.SyntaxEditorMain.SelectedView.CurrentDocumentLine.LineIndicators.IndexOf(BookmarkLineIndicator.DefaultName)
        If indexOfBookmarkIndicator <> -1 Then
            CType(Me.SyntaxEditorMain.SelectedView.CurrentDocumentLine.LineIndicators.Item(indexOfBookmarkIndicator), BookmarkLineIndicator).CanNavigateTo = Not CType(Me.SyntaxEditorMain.SelectedView.CurrentDocumentLine.LineIndicators.Item(indexOfBookmarkIndicator), BookmarkLineIndicator).CanNavigateTo
            Me.SyntaxEditorMain.Invalidate()
        End If

        GlobalVars._mainapp.UserControlBookmark1.RefreshBookmarkInfo()

    End Sub

    <DoNotObfuscate()> _
    Private Sub ToggleBookmarkEnableAll()
        ' Each bookmark is flipped on its own, so a mix stays mixed. For example, two enabled
        ' bookmarks and one disabled bookmark become two disabled and one enabled.
        Dim documentLines As DocumentLineCollection = Me.SyntaxEditorMain.Document.Lines
        Dim indexOfBookmarkIndicator As Int32
        For Each documentLine As DocumentLine In documentLines
            indexOfBookmarkIndicator = documentLine.LineIndicators.IndexOf(BookmarkLineIndicator.DefaultName)
            If indexOfBookmarkIndicator <> -1 Then
                CType(documentLine.LineIndicators.Item(indexOfBookmarkIndicator), BookmarkLineIndicator).CanNavigateTo = Not CType(documentLine.LineIndicators.Item(indexOfBookmarkIndicator), BookmarkLineIndicator).CanNavigateTo
                Me.SyntaxEditorMain.Invalidate()
            End If
        Next

        GlobalVars._mainapp.UserControlBookmark1.RefreshBookmarkInfo()
    End Sub

    <DoNotObfuscate()> _
    Private Sub ClearAllBookmarks()
        ' Removes every bookmark in the document in one call, then refreshes the panel.
        Me.SyntaxEditorMain.Document.LineIndicators.Clear(BookmarkLineIndicator.DefaultName)

        GlobalVars._mainapp.UserControlBookmark1.RefreshBookmarkInfo()
    End Sub

    <DoNotObfuscate()> _
    Private Sub MoveNextBookmark()
        ' Moves to the next bookmark line, using the editor's own indicator navigation.
        Me.SyntaxEditorMain.SelectedView.GotoNextLineIndicator(BookmarkLineIndicator.DefaultName)
    End Sub

    <DoNotObfuscate()> _
    Private Sub MovePrevBookmark()
        ' Moves to the previous bookmark line, using the editor's own indicator navigation.
        Me.SyntaxEditorMain.SelectedView.GotoPreviousLineIndicator(BookmarkLineIndicator.DefaultName)
    End Sub

    <DoNotObfuscate()> _
    Private Sub ClearIndicators()
        ' The layer count is checked before the lookup by name. Only the Breakpoint layer is
        ' cleared.
        If Me.SyntaxEditorMain.Document.SpanIndicatorLayers.Count > 0 AndAlso Me.SyntaxEditorMain.Document.SpanIndicatorLayers("Breakpoint") IsNot Nothing Then
            Me.SyntaxEditorMain.Document.SpanIndicatorLayers("Breakpoint").Clear()

        End If
    End Sub

    ''' <summary>
    ''' A read-only document gets the locked icon.
    ''' </summary>
    Friend Overrides Function GetIcon() As Image
        If _readonly = True Then
            Return My.Resources.document_powershell_new_locked
        Else
            Return My.Resources.document_powershell_new
        End If
    End Function

    ''' <summary>
    ''' Reading this property moves a small state machine forward. State 1 returns True at once and
    ''' resets to 0 when the busy marker is shown; otherwise it moves to state 2 and returns False.
    ''' State 2 resets to 0 and returns True. Any other state returns False. So, without the busy
    ''' marker, a halt request is reported on the second read.
    ''' </summary>
    <DoNotObfuscate()> _
    Friend ReadOnly Property isPausedStep() As Boolean
        Get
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

    <DoNotObfuscate()> _
    Friend Function isDirty() As Boolean
        Return SyntaxEditorMain.Document.Modified
    End Function

    <DoNotObfuscate()> _
    Friend Function GetDocumentText() As String
        Return SyntaxEditorMain.Document.Text
    End Function

    ''' <summary>
    ''' Returns the text of a zero-based line. An index at or past the line count returns an empty
    ''' string; for example, 10 in a 10-line document returns "".
    ''' </summary>
    <DoNotObfuscate()> _
    Friend Function GetDocumentLineText(ByVal index As Int32) As String
        ' A negative index passes this check. On Error Resume Next then makes the function return
        ' Nothing instead of throwing.
        If index >= SyntaxEditorMain.Document.Lines.Count Then
            Return ""
        End If
        On Error Resume Next
        Return SyntaxEditorMain.Document.Lines(index).Text
        On Error GoTo 0
    End Function

    <DoNotObfuscate()> _
    Friend Function isBreakpointLine(ByVal index As Int32) As Boolean

        If index = _toCursor Then
            _toCursor = -1
            Return True
        ElseIf _stepover > -1 AndAlso index >= _stepover Then
            _stepover = -1
            _stepOut = False
            Return True
        Else
            Return SyntaxEditorMain.Document.Lines(index).SpanIndicators.Contains("Breakpoint")
        End If

    End Function


    ''' <summary>
    ''' Returns the starting character offset of a zero-based line.
    ''' </summary>
    <DoNotObfuscate()> _
    Friend Function GetLineOffset(ByVal index As Int32) As Int32
        ' An out-of-range index that passes this check returns 0 rather than throwing.
        If index > SyntaxEditorMain.Document.Lines.Count Then
            Return 0
        End If
        On Error Resume Next
        Return SyntaxEditorMain.Document.Lines(index).StartOffset
        On Error GoTo 0
    End Function

    Private Sub ButtonItem12_Click(sender As Object, e As EventArgs) Handles ButtonItem12.Click
        StepOut()
    End Sub

    Private Sub ButtonItem4_Click(sender As Object, e As EventArgs) Handles ButtonItemStep.Click
        DoStep()
    End Sub

    Private Sub ButtonItem1_Click(sender As Object, e As EventArgs) Handles ButtonItemNewBreakpoints.Click
        ToggleBreakpoint()
    End Sub

    ''' <summary>
    ''' Removes every breakpoint recorded for the current file by joining the dictionary keys into
    ''' one id list. For example, keys 1, 3 and 7 produce "remove-psbreakpoint -id 1,3,7". Nothing
    ''' is sent when the file has no entry or the entry is empty.
    ''' </summary>
    Private Sub ButtonItem2_Click(sender As Object, e As EventArgs) Handles ButtonItem2.Click

        If Not breakpintDictionary.ContainsKey(SyntaxEditorMain.Document.Filename) Then
            Exit Sub
        End If

        Dim bp As Dictionary(Of Integer, LineBreakpoint) = breakpintDictionary(SyntaxEditorMain.Document.Filename)
        Dim bpList As String = Nothing

        For Each Key As Int32 In bp.Keys
            bpList += Key & ","
        Next
        If bpList Is Nothing Then
            Exit Sub
        End If
        ' Drops the trailing comma left by the loop.
        bpList = bpList.Substring(0, bpList.Length - 1)

        Dim pushed As Boolean = _mainapp.AcquireHost()
        _mainapp.ExecuteUI("remove-psbreakpoint -id " & bpList)

    End Sub

    ''' <summary>
    ''' Starts a normal run of the whole document.
    ''' </summary>
    Private Sub ButtonItem3_Click(sender As Object, e As EventArgs)
        Cmd_RunScript(run_options.normal, run_range.all)
    End Sub

    Private Sub ButtonItemDebug_Click(sender As Object, e As EventArgs) Handles ButtonItemDebug.Click
        'debug
        Cmd_ToggleDebugger()
    End Sub

    ''' <summary>
    ''' Checks the debug button and enables the breakpoint buttons.
    ''' </summary>
    Private Sub Cmd_DebuggerOn()

        ButtonItemDebug.Checked = True
        ButtonItemNewBreakpoints.Enabled = True
        ButtonItem2.Enabled = True
        ButtonItem7.Enabled = True

    End Sub

    ''' <summary>
    ''' Matches the breakpoint buttons to the debug button's current Checked state.
    ''' </summary>
    Friend Sub Cmd_ToggleDebugger()

        If ButtonItemDebug.Checked = True Then
            Cmd_DebuggerOn()
        Else
            ButtonItemNewBreakpoints.Enabled = False
            ButtonItem2.Enabled = False
            ButtonItem7.Enabled = False
        End If

    End Sub

    Private Sub ButtonItem11_Click(sender As Object, e As EventArgs) Handles ButtonItemContinue.Click

        DoStepContinue()

    End Sub

    ''' <summary>
    ''' The resume action is set to Stop before the host is released and the session is exited.
    ''' </summary>
    Private Sub ButtonItem6_Click(sender As Object, e As EventArgs) Handles ButtonItem6.Click
        'Cancel

        PSBreakPointAction = System.Management.Automation.DebuggerResumeAction.Stop
        Me.cancelExecution()

    End Sub

    ''' <summary>
    ''' Releases the host and then exits the session, in that order.
    ''' </summary>
    Friend Sub cancelExecution()
        _parent.ReleaseHost()
        _parent.ExitSession()
    End Sub

    <DoNotObfuscate()> _
    Friend Sub ShowBusy()
        ' Queues PRV_ShowBusy on the UI thread and returns without waiting for it.
        Me.BeginInvoke(New _ShowBusy(AddressOf PRV_ShowBusy))
    End Sub

    ''' <summary>
    ''' _doShowBusy makes repeated calls do nothing while it is set; isPausedStep also reads it. The
    ''' first Current statement indicator is replaced by a busy indicator over the same range. Any
    ''' failure, such as an empty layer, is ignored.
    ''' </summary>
    Private Sub PRV_ShowBusy()
        If _doShowBusy = True Then Exit Sub
        _doShowBusy = True
        If Me.SyntaxEditorMain.Document.SpanIndicatorLayers("Current statement") IsNot Nothing Then
            Try
                'get first span-indicator
                Dim si As SpanIndicator = Me.SyntaxEditorMain.Document.SpanIndicatorLayers("Current statement")(0)
                Dim tr As TextRange = si.TextRange
                Me.SyntaxEditorMain.Document.SpanIndicatorLayers("Current statement").Clear()
                AddSpanIndicator("Current statement", 300, New CustomSpanIndicatorBusy, tr)
                Me.SyntaxEditorMain.SelectedView.EnsureVisible(tr.StartOffset, False)
            Catch
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Does nothing while the control is exiting. Otherwise it queues the pause button state on the
    ''' UI thread and logs any failure to queue it.
    ''' </summary>
    <DoNotObfuscate()> _
    Friend Sub ButtonState_Suspend()
        Try
            If _isExiting Then Exit Sub
            Me.BeginInvoke(New _ButtonState_Suspend(AddressOf PRV_ButtonState_Suspend))
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        End Try

    End Sub

    ''' <summary>
    ''' Sets the paused state: clears run-to-cursor, enables Continue, Step, Cancel and the
    ''' breakpoint buttons, and disables the run commands. It enables the editor again after the
    ''' debug run disabled it, then gives focus to the console or the editor depending on
    ''' consoleInput.
    ''' </summary>
    Public Sub PRV_ButtonState_Suspend()
        _toCursor = -1
        ComboBoxEx1.Enabled = True
        With Me
            .ButtonItemContinue.Enabled = True
            .ButtonItemRun.Enabled = False
            .RunSelectionToolStripMenuItem.Enabled = False
            .BisHierImDebuggerAusführenToolStripMenuItem.Enabled = False
            .ButtonItemStep.Enabled = True
            .ButtonItem21.Enabled = True
            .ButtonItem6.Enabled = True
            .ButtonItem12.Enabled = True
            .ButtonItemNewBreakpoints.Enabled = True
            .ButtonItem2.Enabled = True
            .ButtonItem7.Enabled = True
        End With

        ButtonItem12.Checked = False

        WriteStatus(My.Resources.Messages.debugStatus4, 2, "")
        SyntaxEditorMain.Enabled = True

        If consoleInput Then
            GlobalVars._mainapp.ct.p1.Focus()
        Else
            Me.SyntaxEditorMain.Focus()
        End If

    End Sub

    ''' <summary>
    ''' Checks for a disposed control before queueing the step button state on the UI thread. Other
    ''' failures to queue it are logged.
    ''' </summary>
    <DoNotObfuscate()> _
    Friend Sub ButtonState_Step()

        If Me Is Nothing OrElse Me.IsDisposed Then Exit Sub

        Try
            Me.BeginInvoke(New _ButtonState_Step(AddressOf PRV_ButtonState_Step))
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        End Try

    End Sub

End Class
