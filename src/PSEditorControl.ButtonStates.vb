' Keeps the editor's run, step and breakpoint controls in step with the script host's execution
' lifecycle, and handles the editor events that go with it. When the host raises onExecutionStart,
' the run controls are disabled through PRV_ButtonState_StepNoDebug. DoStep and DoStepContinue
' store a resume action in GlobalVars.PSBreakPointAction, release the host, update the controls
' through PRV_ButtonState_Step and send "exit". onExecutionEnd leads to _ResetRunButtons, which
' restores the idle layout and undoes state from a selection run or a copied script. The remaining
' handlers cover file drops, help lookup, caret tracking, status text and runtime error tooltips.
Imports System.IO
Imports System.Management.Automation
Imports ActiproSoftware.SyntaxEditor
Imports ActiproSoftware.SyntaxEditor.Addons.DotNet
Imports ActiproSoftware.SyntaxEditor.Addons.Dynamic
Imports System.Data
Imports PSP.PermissionCheck
Imports PSP.Components
Imports DevComponents.Editors
Imports ActiproSoftware.Shared

Partial Class PSEditorControl
    Inherits UserControlEditorBase

    ''' <summary>
    ''' Called by DoStep and DoStepContinue before they send "exit": disables the run, step and
    ''' breakpoint controls so no second resume can be issued, leaves ButtonItem6 enabled, refreshes
    ''' the function list and syntax check, writes the status and marks PlusHost.main.debugState
    ''' active.
    ''' </summary>
    Public Sub PRV_ButtonState_Step()
        ComboBoxEx1.Enabled = False

        With Me
            .ButtonItemStep.Enabled = False
            .ButtonItem21.Enabled = False 'Into
            .ButtonItem25.Enabled = False
            .ButtonItemContinue.Enabled = False
            .ButtonItemRun.Enabled = False
            RunSelectionToolStripMenuItem.Enabled = False

            BisHierImDebuggerAusführenToolStripMenuItem.Enabled = False

            .ButtonItem12.Enabled = False 'toCursor
            .ButtonItem6.Enabled = True

            .ButtonItemNewBreakpoints.Enabled = False
            .ButtonItem2.Enabled = False 'DeleteBreakpoints
            .ButtonItem7.Enabled = False 'DeleteAddedBreakpoints

            ' Same refresh as in SyntaxEditorMain_SelectionChanged; ErrorOn follows the check
            ' state of SyntaxCheckToolStripMenuItem.
            FunctionList() 'Update Functionlist
            If SyntaxCheckToolStripMenuItem.Checked = True Then
                UserControlErrorList1.ErrorOn = True
                DoSyntaxCheck()
            Else
                UserControlErrorList1.ErrorOn = False
            End If
            ' The debugStatus3 suffix is added only when ButtonItemDebug is checked; otherwise the
            ' status ends in a single space. Colour 3 makes WriteStatus show it in green.
            Dim sstate As String = ""
            If ButtonItemDebug.Checked = True Then
                sstate = My.Resources.Messages.debugStatus3
            End If
            If ButtonItem10.Checked = True Then
                WriteStatus(My.Resources.Messages.debugStatus1 & " " & sstate, 3)
            Else
                WriteStatus(My.Resources.Messages.debugStatus2 & " " & sstate, 3)
            End If
        End With
        PlusHost.main.debugState = PSP.Components.PlusHost.main.Enumdebugstate.active
    End Sub

    ''' <summary>
    ''' Runs when execution starts while _isExecuting is False. It disables the same controls as
    ''' PRV_ButtonState_Step and also ButtonItemDebug, but does no refresh, writes no status and
    ''' leaves debugState unchanged.
    ''' </summary>
    Public Sub PRV_ButtonState_StepNoDebug()
        ComboBoxEx1.Enabled = False
        With Me
            .ButtonItemStep.Enabled = False
            .ButtonItem21.Enabled = False 'Into
            .ButtonItem25.Enabled = False
            .ButtonItemContinue.Enabled = False
            .ButtonItemRun.Enabled = False
            RunSelectionToolStripMenuItem.Enabled = False

            BisHierImDebuggerAusführenToolStripMenuItem.Enabled = False

            .ButtonItem6.Enabled = True 'stop
            .ButtonItem12.Enabled = False 'toCursor
            .ButtonItemNewBreakpoints.Enabled = False
            .ButtonItem2.Enabled = False 'delete breakpoints
            .ButtonItem7.Enabled = False 'DeleteAddedBreakpoints
            .ButtonItemDebug.Enabled = False
        End With
    End Sub

    ''' <summary>
    ''' A call from a thread other than the UI thread re-invokes this method through the
    ''' __ResetRunButtons delegate, so every control change below happens on the thread that owns
    ''' the control.
    ''' </summary>
    Public Sub _ResetRunButtons()   'When Powershell ist Ready
        If Me.InvokeRequired Then
            Invoke(New __ResetRunButtons(AddressOf _ResetRunButtons))
        Else
            ComboBoxEx1.Enabled = True
            _toCursor = -1
            With Me
                .ButtonItemRun.Enabled = True
                RunSelectionToolStripMenuItem.Enabled = True
                BisHierImDebuggerAusführenToolStripMenuItem.Enabled = True

                .ButtonItemStep.Enabled = False
                .ButtonItem21.Enabled = False 'Into
                .ButtonItem25.Enabled = True
                .ButtonItem12.Enabled = False 'toCursor
                .ButtonItemContinue.Enabled = False
                .ButtonItem6.Enabled = False 'stop
                ButtonItem12.Checked = False
                .ButtonItemDebug.Enabled = True
                ' The three breakpoint buttons need debug mode checked and a titled document. For
                ' example, debug checked on an untitled document leaves all three disabled.
                .ButtonItemNewBreakpoints.Enabled = (Me.ButtonItemDebug.Checked And Not _isUntitled)
                .ButtonItem2.Enabled = (Me.ButtonItemDebug.Checked And Not _isUntitled)
                .ButtonItem7.Enabled = (Me.ButtonItemDebug.Checked And Not _isUntitled)

                ' The "Breakpoint" layer may be absent, which is why both branches test it for
                ' Nothing before changing its visibility.
                Dim layer As SpanIndicatorLayer = SyntaxEditorMain.Document.SpanIndicatorLayers("Breakpoint")

                ' With a pushed runspace, debugging and breakpoint editing are turned off and the
                ' breakpoint markers hidden; otherwise the markers are shown again. Invalidate
                ' repaints the editor so the change appears at once.
                If GlobalVars._mainapp.PlusHost1.PSPlusHost.IsRunspacePushed = True Then
                    .ButtonItem25.Enabled = False
                    .ButtonItemDebug.Enabled = False
                    ButtonItemNewBreakpoints.Enabled = False
                    ButtonItem2.Enabled = False
                    ButtonItem7.Enabled = False
                    If layer IsNot Nothing Then
                        layer.Visible = False
                        SyntaxEditorMain.Invalidate()
                    End If
                Else
                    If layer IsNot Nothing Then
                        layer.Visible = True
                        SyntaxEditorMain.Invalidate()
                    End If
                End If
            End With
            ' After a run of selected text, each line's background is cleared and its
            ' selection-margin colour is restored from _linecolors by line index. A failing lookup
            ' is logged and the loop moves on to the next line.
            If _isSelectionRun Then
                'remove selection marking

                For Each selline As DocumentLine In SyntaxEditorMain.Document.Lines
                    selline.BackColor = Color.Empty
                    Try
                        selline.SelectionMarginMarkColor = _linecolors(selline.Index)
                    Catch ex As Exception
                        CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
                    End Try

                Next

                _isSelectionRun = False
            End If

            ' Re-enables the editor that DoStep and DoStepContinue disabled.
            SyntaxEditorMain.Enabled = True
            _skipmodification = False

            PlusHost.main.activeIDE = Nothing

            ' When the run used a copy of the script, the filename saved in _isOldFileName is put
            ' back and the modified flag is cleared, so the copy is not reported as an unsaved
            ' change.
            If _iscopyscript Then
                _ismodifiedscript = False
                SyntaxEditorMain.Document.Filename = _isOldFileName
                _isOldFileName = ""
                _iscopyscript = False
            End If
            ' PlusHost.main.activeIDE and debugControl are both cleared by the end of the reset.
            PlusHost.main.debugControl = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Resumes without stepping. The Continue action is stored before "exit" is sent through
    ''' _parent.RunCommand. Unlike DoStep, it releases the host before updating the controls.
    ''' </summary>
    <DoNotObfuscate()> Friend Sub DoStepContinue()
        GlobalVars.PSBreakPointAction = DebuggerResumeAction.Continue
        _parent.ReleaseHost()
        PRV_ButtonState_Step()
        SyntaxEditorMain.Enabled = False
        PlusHost.main._isExit = True
        ' Only continuing clears the "Current statement" layer; DoStep leaves it in place.
        If SyntaxEditorMain.Document.SpanIndicatorLayers("Current statement") IsNot Nothing Then
            SyntaxEditorMain.Document.SpanIndicatorLayers("Current statement").Clear()
        End If

        _parent.RunCommand("exit")

    End Sub

    ''' <summary>
    ''' Same sequence as DoStepContinue with StepInto as the action, except that the controls are
    ''' updated before the host is released and the current-statement highlight is kept.
    ''' </summary>
    <DoNotObfuscate()> Friend Sub DoStep()
        GlobalVars.PSBreakPointAction = DebuggerResumeAction.StepInto
        PRV_ButtonState_Step()
        _parent.ReleaseHost()
        SyntaxEditorMain.Enabled = False
        PlusHost.main._isExit = True
        _parent.RunCommand("exit")
    End Sub

    ''' <summary>
    ''' Me.Invoke runs the disabling synchronously on the UI thread. It is skipped while
    ''' _isExecuting is True.
    ''' </summary>
    Private Sub _host_onExecutionStart() Handles _parent.onExecutionStart
        If _isExecuting = False Then
            Me.Invoke(New _ButtonState_StepNoDebug(AddressOf PRV_ButtonState_StepNoDebug))
        End If
    End Sub

    ''' <summary>
    ''' _isExecuting is cleared first so that the next onExecutionStart applies
    ''' PRV_ButtonState_StepNoDebug again.
    ''' </summary>
    Private Sub _host_onExecutionEnd() Handles _parent.onExecutionEnd
        _isExecuting = False
        _ResetRunButtons()
    End Sub

    Sub OpenFile(ByVal path As String)
        Me._parent.OpenFile(path)
    End Sub

    ''' <summary>
    ''' Returns "" for a missing file or for any read error, so callers treat "" as "no template
    ''' found".
    ''' </summary>
    Private Function ReadTextFile(ByVal path As String) As String
        If System.IO.File.Exists(path) = False Then Return ""
        Dim sr As StreamReader
        Try
            sr = New StreamReader(path)
            Dim str As String = sr.ReadToEnd
            sr.Close()
            Return str
        Catch ex As Exception
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' For file drops the drag effect is chosen from the modifier keys, and the NonText branch
    ''' below decides what is inserted: Control inserts a per-extension template, Shift inserts the
    ''' raw paths, and a plain drop opens known script and text files.
    ''' </summary>
    Private Sub SyntaxEditorMain_PasteDragDrop(ByVal sender As Object, ByVal e As ActiproSoftware.SyntaxEditor.PasteDragDropEventArgs) Handles SyntaxEditorMain.PasteDragDrop
        ' The keys are compared by equality, so Shift+Control matches neither flag and is handled
        ' as a plain drop.
        Dim IsShiftKey As Boolean = (ModifierKeys = Keys.Shift)
        Dim IsControlKey As Boolean = (ModifierKeys = Keys.Control)
        Try
            If e.DataObject.GetDataPresent(DataFormats.FileDrop) Then
                If IsShiftKey Then
                    e.DragEventArgs.Effect = DragDropEffects.Link
                ElseIf IsControlKey Then
                    e.DragEventArgs.Effect = DragDropEffects.Copy
                Else
                    e.DragEventArgs.Effect = DragDropEffects.Copy
                End If
                ' Any file drop first gets the text "Data". The NonText branch below replaces it
                ' in every case.
                e.Text = "Data"
            End If


        Catch ex As Exception
            ' If setting up the effect fails, the handler leaves at once and nothing below runs.
            Exit Sub
        End Try

        Select Case e.Source
            Case PasteDragDropSource.NonText
                If e.DataObject.GetDataPresent(DataFormats.FileDrop) Then
                    Dim droppedfile As String = ""
                    ' The first file's extension picks a template named ext & "_shortcut.txt" in
                    ' the Hints folder, and %filename% in it is replaced by the path. For example,
                    ' dropping b.CSV reads ".csv_shortcut.txt"; if that template is missing or
                    ' empty, the path itself is inserted.
                    If IsControlKey Then
                        Dim filenames = e.DataObject.GetData(DataFormats.FileDrop)
                        If TypeOf filenames Is Array Then
                            Dim arr = DirectCast(filenames, Array)
                            If arr.Length > 0 Then
                                droppedfile = arr(0)
                            End If
                        Else
                            droppedfile = filenames
                        End If
                        Dim ext As String = Path.GetExtension(droppedfile).ToLower
                        Dim shortpath As String = ext & "_shortcut.txt"
                        Dim insertpath = Path.Combine(cGetFolder.GetAppFolder(PermissionChecker.FolderType.Hints), shortpath)
                        Dim tw As String = ReadTextFile(insertpath)
                        If tw <> "" Then
                            e.Text = tw.Replace("%filename%", filenames(0))
                        Else
                            e.Text = droppedfile
                        End If

                    ElseIf IsShiftKey Then
                        ' All dropped paths are inserted one per line, joined by CRLF, with no
                        ' quoting.
                        Dim filenames = e.DataObject.GetData(DataFormats.FileDrop)
                        If TypeOf filenames Is Array Then
                            Dim arr = DirectCast(filenames, Array)
                            e.Text = String.Join(vbCrLf, arr.Cast(Of Object)())
                        Else
                            e.Text = filenames
                        End If

                    Else
                        ' Each file whose extension is in the list is opened in its own editor. If
                        ' at least one is opened, e.Text = Nothing and nothing is inserted. For
                        ' example, dropping a .ps1 together with a .exe opens the .ps1 and inserts
                        ' neither path.
                        Dim nonps1 As Boolean = False
                        Dim droppedfiles = e.DataObject.GetData(DataFormats.FileDrop)
                        Dim openhandled As Boolean = False
                        If TypeOf droppedfiles Is Array Then
                            For Each droppedf As String In droppedfiles
                                Dim ext As String = Path.GetExtension(droppedf).ToLower
                                Select Case ext
                                    Case ".ps1", ".psm1", ".psd1", ".xml", ".ps1xml", ".vb", ".cs", ".htm", ".html", ".txt", ".sql"
                                        _parent.OpenFile(droppedf)
                                        openhandled = True
                                End Select
                            Next
                        Else
                            Dim ext As String = Path.GetExtension(droppedfiles).ToLower
                            Select Case ext
                                Case ".ps1", ".psm1", ".psd1", ".xml", ".ps1xml", ".vb", ".cs", ".htm", ".html", ".txt", ".sql"
                                    _parent.OpenFile(droppedfiles)
                                    openhandled = True
                            End Select
                        End If
                        If openhandled = True Then
                            e.Text = Nothing
                        Else

                            ' Only the array case adds quotes: if the joined text contains a
                            ' space, the whole block is wrapped once in single quotes, for example
                            ' 'C:\My Tools\x.exe'.
                            If TypeOf droppedfiles Is Array Then
                                Dim arr = DirectCast(droppedfiles, Array)
                                e.Text = String.Join(vbCrLf, arr.Cast(Of Object)())
                                If e.Text.Contains(" ") Then
                                    e.Text = "'" & e.Text & "'"
                                End If
                            Else
                                e.Text = droppedfiles
                            End If
                        End If

                    End If
                    Exit Select
                End If
        End Select

    End Sub


    ''' <summary>
    ''' If the caret word is a single space, the token before the caret is read instead. If that
    ''' fails, the error is logged and the space stays the topic. An empty word falls back to the
    ''' "Code Editor" topic.
    ''' </summary>
    Public Overrides Sub InvokeHelp()
        Dim word As String = SyntaxEditorMain.SelectedView.GetCurrentWordText()
        If word = " " Then
            Try
                Dim token1 As DynamicToken
                token1 = CType(SyntaxEditorMain.SelectedView.GetCurrentToken, DynamicToken)
                Dim stream2 As ActiproSoftware.SyntaxEditor.TokenStream = SyntaxEditorMain.Document.GetTokenStream(token1)
                token1 = CType(stream2.ReadReverse, DynamicToken)
                word = SyntaxEditorMain.Document.GetTokenText(CType(token1, IToken))
            Catch ex As Exception
                CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
            End Try
        End If
        If word = "" Then
            word = "Code Editor"
        End If
        GlobalVars._mainapp.ShowHelpForTopic(word)
    End Sub

    Public Overrides Sub RecalcLayout()

    End Sub

    ''' <summary>
    ''' ".psm1" takes precedence over ".psd1", whether it comes from the extension or the Tag;
    ''' anything else gives ".ps1". For example, "x.PSD1" with Tag ".psm1" returns ".psm1". Any
    ''' exception also gives ".ps1".
    ''' </summary>
    Friend Overrides Function GetDocType() As String
        Try
            Dim xorgdoctype As String = Path.GetExtension(SyntaxEditorMain.Document.Filename)
            Return If((xorgdoctype.ToLower = ".psm1") Or (Me.Tag = ".psm1"), ".psm1", If((xorgdoctype.ToLower = ".psd1") Or (Me.Tag = ".psd1"), ".psd1", ".ps1"))
        Catch
            Return ".ps1"
        End Try
    End Function

    ''' <summary>
    ''' Shows the caret position as 1-based line and character. On a change of line, a pending
    ''' _isDirty refresh runs once, and the function combo is synced to the caret line.
    ''' </summary>
    Private Sub SyntaxEditorMain_SelectionChanged(ByVal sender As Object, ByVal e As ActiproSoftware.SyntaxEditor.SelectionEventArgs) Handles SyntaxEditorMain.SelectionChanged
        Try
            If Me.ParentForm IsNot Nothing Then
                Dim mainwindow As PSPlusApp = CType(Me.ParentForm, PSPlusApp)
                mainwindow.LabelPosition.Text = "Line " & CStr(e.CaretDocumentPosition.Line + 1) & " Char " & CStr(e.CaretDocumentPosition.Character + 1)
            End If
            If e.LastCaretDocumentPosition.Line <> e.CaretDocumentPosition.Line Then
                If _isDirty = True Then
                    _isDirty = False
                    FunctionList() 'Update Functionlist
                    If SyntaxCheckToolStripMenuItem.Checked = True Then
                        UserControlErrorList1.ErrorOn = True
                        DoSyntaxCheck()
                    Else
                        UserControlErrorList1.ErrorOn = False
                    End If
                End If
                ' _fromcombo is consumed here: a line change while it is True skips the lookup
                ' once and resets the flag.
                If _fromcombo = True Then
                    _fromcombo = False
                Else

                    If Panel1.Visible = True Then
                        Dim highestFound As Object = -1
                        Dim functionName As String = ""
                        For Each combomb As ComboItem In Me.ComboBoxEx1.Items
                            If combomb.Tag.StartOffset <= e.CaretDocumentPosition.Line AndAlso combomb.Tag.EndOffset >= e.CaretDocumentPosition.Line Then
                                If highestFound < combomb.Tag.StartOffset Then
                                    highestFound = combomb.Tag.StartOffset
                                    functionName = combomb.Text
                                End If
                            End If
                        Next
                        Me.ComboBoxEx1.Text = functionName
                    End If

                End If

            End If

        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        End Try
    End Sub


    ''' <summary>
    ''' A call from a thread other than the UI thread is re-invoked through the _WriteStatus
    ''' delegate. _statustext and _statuscolor are stored even when there is no parent form.
    ''' </summary>
    Friend Sub WriteStatus(ByVal text As String, ByVal color As Integer, Optional ByVal toolTip As String = "")
        If Me.InvokeRequired Then
            Invoke(New _WriteStatus(AddressOf WriteStatus), text, color, toolTip)
        Else
            ' Truncation happens only when a tooltip is given: 50 characters plus "..." (53 in
            ' total), with the full detail left in the tooltip.
            If toolTip <> "" AndAlso text.Length > 50 Then
                text = text.Substring(0, 50) & "..."
            End If
            _statustext = text
            _statuscolor = color
            Dim mainwindow As PSPlusApp = CType(Me.ParentForm, PSPlusApp)
            If mainwindow IsNot Nothing Then
                mainwindow.LabelStatus.Text = text
                mainwindow.LabelStatus.Tooltip = toolTip
                ' Colour codes are 1 for dark blue, 2 for red and 3 for green; any other value
                ' keeps the previous colour.
                If color = 1 Then
                    mainwindow.LabelStatus.ForeColor = System.Drawing.Color.DarkBlue
                ElseIf color = 2 Then
                    mainwindow.LabelStatus.ForeColor = System.Drawing.Color.Red
                ElseIf color = 3 Then
                    mainwindow.LabelStatus.ForeColor = System.Drawing.Color.Green
                End If
                mainwindow.LabelStatus.Refresh()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Shows a runtime error in three places: red status text with the positional message as its
    ''' tooltip, a balloon tooltip at the error column, and a squiggle of errlength characters.
    ''' </summary>
    Friend Sub ShowErrTooltip(ByVal message As String, ByVal line As Integer, ByVal offset As Integer, ByVal positionalmessage As String, ByVal errlength As Integer)

        If Me.InvokeRequired Then
            Invoke(New _ShowErrTooltip(AddressOf ShowErrTooltip), message, line, offset, positionalmessage, errlength)
            Exit Sub
        End If

        WriteStatus(message, 2, positionalmessage & vbCrLf & message)

        ' The column is zero-based, so offset 5 gives pos 4. When offset is 0 or less, CUInt
        ' throws, and the column is parsed instead from the third colon-separated field of the
        ' positional message's second line, minus one.
        Dim pos As UInteger = 0
        Try
            pos = CUInt(offset - 1)
        Catch exa As Exception
            Try
                pos = CUInt(CInt(positionalmessage.Split(vbLf)(1).Split(":")(2)) - 1)
            Catch ex As Exception
                CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
            End Try
        End Try
        ' Clears the previous "syntaxerror" line indicators before the new error is placed.
        SyntaxEditorMain.Document.LineIndicators.Clear("syntaxerror")
        Try
            ' line is used as a zero-based index into Lines. EnsureVisible scrolls to the error
            ' first so that GetCharacterBounds returns on-screen coordinates for the balloon.
            Dim pos2 As Integer = SyntaxEditorMain.Document.Lines(line).StartOffset + pos
            SyntaxEditorMain.SelectedView.EnsureVisible(pos2, True)
            Dim mypoint As Rectangle = SyntaxEditorMain.SelectedView.GetCharacterBounds(pos2)

            If ToolTip1.Active Then ToolTip1.Hide(SyntaxEditorMain)

            ' ToolTip1 is disposed and rebuilt for each error, which drops any balloon from an
            ' earlier error. The final Show hides the new balloon after 8000 ms.
            ToolTip1.Dispose()
            ToolTip1 = New ToolTip
            ToolTip1.Active = False
            ToolTip1.IsBalloon = True
            ToolTip1.ToolTipTitle = "Runtime Error"
            ToolTip1.ToolTipIcon = ToolTipIcon.Error
            message = ShortenTip(message)
            ToolTip1.Show(message, SyntaxEditorMain, mypoint.Right, mypoint.Bottom)
            ToolTip1.Active = True
            ToolTip1.Show(message, SyntaxEditorMain, mypoint.Right, mypoint.Bottom, 8000)
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        End Try


        Try

            ' The squiggle has its own Try block, so it is still drawn when placing the tooltip
            ' fails.
            Dim pos3 As Integer = SyntaxEditorMain.Document.Lines(line).StartOffset + pos

            AddSquiggleLine(pos3, errlength)

        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        End Try
    End Sub

End Class
