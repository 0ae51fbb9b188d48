' Keeps the PowerShell editor's function list, syntax-error list and debugger line breakpoints in
' step with the text being edited, and handles the hover, click and toolbar events tied to them.
' FunctionList and DoSyntaxCheck both return early while _blocksyntaxcheck is set. A left click on
' an error glyph reruns both of them; any other left click in the indicator margin toggles a
' breakpoint. RefreshConsoleBreakpoints and Refresh_psbreakpoints rebuild the PowerShell session's
' breakpoints from the "Breakpoint" span indicators through _parent or the main app's
' ExecuteSilent, then write the new ids back into shared GlobalVars state.
Imports System.ComponentModel
Imports DevComponents.DotNetBar
Imports DevComponents.Editors
Imports System.Text
Imports System.Management.Automation

Partial Friend Class PSEditorControl
    Inherits PSP.UserControlEditorBase

    ''' <summary>
    ''' Wraps tooltip text by adding a CRLF after a space, but only once more than 80 characters
    ''' have been copied since the last break, so words are never split. For example, a space at the
    ''' 85th character of a line gets a break after it, and counting restarts from zero. Text with
    ''' no spaces is returned unchanged.
    ''' </summary>
    Private Function ShortenTip(ByVal text As String) As String
        Dim sb As New StringBuilder
        Dim ch As Char
        Dim rowcount As Integer = 0
        Dim pos As Integer

        rowcount = 0
        For pos = 0 To text.Length - 1
            ch = text.Substring(pos, 1)
            sb.Append(ch)
            rowcount += 1
            ' The space is appended before the break, so each wrapped line ends in a trailing
            ' space.
            If ch = " " And rowcount > 80 Then
                rowcount = 0
                sb.Append(vbCrLf)
            End If
        Next pos
        Return sb.ToString()
    End Function
    ''' <summary>
    ''' Opens a token stream at the token containing the given offset and reads backwards, returning
    ''' the first token whose ID equals the one asked for. Reading stops, returning Nothing, as soon
    ''' as a token starting at offset 0 or earlier is read, and that token is not tested against the
    ''' ID.
    ''' </summary>
    Private Function FindTokenReverse(ByVal offset As Integer, ByVal token As Integer) As ActiproSoftware.SyntaxEditor.TokenBase
        Dim ts As ActiproSoftware.SyntaxEditor.TokenStream = Me.SyntaxEditorMain.Document.GetTokenStream(Me.SyntaxEditorMain.Document.GetTextStream(offset).Token)

        While True
            Dim t As ActiproSoftware.SyntaxEditor.TokenBase = ts.ReadReverse()

            If t.StartOffset <= 0 Then
                Exit While
            End If
            If t.ID = token Then
                Return t
            End If
        End While
        Return Nothing
    End Function
    ''' <summary>
    ''' Rebuilds the function drop-down in one forward pass over every token. Token ID 30 opens an
    ''' entry, ID 7 raises a nesting depth and ID 8 lowers it. Each entry records the depth it began
    ''' at, and the entry is closed when an ID 8 token brings the depth back to that value. Example:
    ''' A's token contains "{", so 0 is recorded and the depth becomes 1. B's token has no brace, so
    ''' 1 is recorded. An ID 7 then raises the depth to 2. The next ID 8 drops it to 1 and closes B;
    ''' a second ID 8 drops it to 0 and closes A.
    ''' </summary>
    Friend Sub FunctionList()
        If _blocksyntaxcheck Then Return

        Try
            Panel1.SuspendLayout()

            ComboBoxEx1.Items.Clear()
            ' Sorting is off during the scan, so items stay in insertion order. Sorting is turned
            ' back on after the scan.
            ComboBoxEx1.Sorted = False

            ' The three stacks move together: the name path, the depth each open entry began at,
            ' and the combo item whose end line is filled in when that entry closes.
            Dim funcstack As New Stack(Of String)
            Dim openlinestack As New Stack(Of Int32)
            Dim itemstack As New Stack(Of ComboItem)


            Dim ts As ActiproSoftware.SyntaxEditor.TokenStream = Me.SyntaxEditorMain.Document.GetTokenStream(0)
            Dim openstackcount As Int32 = 0
            Do While Not ts.IsDocumentEnd
                Dim t As ActiproSoftware.SyntaxEditor.TokenBase = ts.Read()
                Select Case t.ID
                    Case 30
                        Dim wordstring As String = SyntaxEditorMain.Document.GetTokenText(t)
                        Dim wd As String
                        Dim script As String
                        ' The name is the token text before any "{". When the token carries a
                        ' brace it also counts as one level of nesting, as shown below.
                        If wordstring.Trim.Contains("{") Then
                            wd = wordstring.Substring(0, wordstring.IndexOf("{")).Trim
                        Else
                            wd = wordstring.Trim
                        End If

                        funcstack.Push(wd)
                        ' Stack.ToArray returns the innermost name first, so the array is reversed
                        ' to build the path outer to inner, for example "Outer -> Inner".
                        Dim s() As String = funcstack.ToArray
                        Array.Reverse(s)
                        script = String.Join(" -> ", s)

                        openlinestack.Push(openstackcount)
                        Dim citem As New ComboItem
                        ' The Positioner holds the zero-based line index, while the label shows
                        ' that index plus one as a user-facing line number.
                        citem.Tag = New Positioner(Me.SyntaxEditorMain.Document.Lines.IndexOf(t.StartOffset))
                        citem.Text = script & " [Line:" & (Me.SyntaxEditorMain.Document.Lines.IndexOf(t.StartOffset) + 1).ToString & "]"
                        ComboBoxEx1.Items.Add(citem)
                        itemstack.Push(citem)

                        If wordstring.Trim.Contains("{") Then
                            openstackcount += 1
                        End If
                    Case 7
                        openstackcount += 1
                    Case 8
                        openstackcount -= 1
                        If openlinestack.Count > 0 Then
                            ' This only closes an entry when the depth returns exactly to the
                            ' level recorded for the innermost open entry. Nested depth changes in
                            ' between leave that entry open.
                            If openstackcount = openlinestack.Peek Then
                                openlinestack.Pop()
                                Dim b() As String = funcstack.ToArray
                                Array.Reverse(b)
                                funcstack.Pop()
                                ' The end line is taken from the closing token's end offset and
                                ' stored on the entry's Positioner.
                                TryCast(itemstack.Pop().Tag, Positioner).EndOffset = Me.SyntaxEditorMain.Document.Lines.IndexOf(t.EndOffset)
                            End If
                        End If
                End Select

            Loop
            ComboBoxEx1.Sorted = True


            ' The function bar is hidden when the scan finds no entries. Because the combo is
            ' re-sorted just before, entries appear alphabetically by label instead of in document
            ' order.
            Panel1.Visible = ComboBoxEx1.Items.Count > 0
            Panel1.ResumeLayout()
        Catch ex As Exception
            ' Any failure is only logged, so the combo may be left partly filled.
            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Reparses the whole document, refills both the error list view and _ErrorList with the same
    ''' line, column and message for each parse error, and then redraws the error bars and
    ''' squiggles. Nothing runs while checking is blocked or while the debugger is in any state
    ''' other than inactive.
    ''' </summary>
    Friend Sub DoSyntaxCheck()
        If _blocksyntaxcheck Then
            Return
        End If
        If PSP.Components.PlusHost.main.debugState <> PSP.Components.PlusHost.main.Enumdebugstate.inactive Then
            'Errors can while debugging
            Return
        End If
        Try
            UserControlErrorList1.errorsListViewEX.BeginUpdate()
            UserControlErrorList1.errorsListViewEX.Items.Clear()
            _ErrorList.Clear()
            ' Trailing whitespace is trimmed before parsing. A Nothing result is treated the same
            ' as having no errors.
            Dim errors As Collections.ObjectModel.Collection(Of System.Management.Automation.PSParseError) = PSP.Components.CodeExpansion.Parser.ParseCode(Me.SyntaxEditorMain.Document.Text.TrimEnd())
            If Not errors Is Nothing Then
                For Each errparse As System.Management.Automation.PSParseError In errors
                    ' StartLine and StartColumn come from the parser's token and are stored as
                    ' text, so they show exactly as the parser reports them.
                    Dim lvi As New ListViewItem(New String() {errparse.Token.StartLine.ToString(), errparse.Token.StartColumn.ToString(), errparse.Message})
                    lvi.ImageIndex = 6
                    UserControlErrorList1.errorsListViewEX.Items.Add(lvi)
                    Dim errorh As New ErrorItem(errparse.Token.StartLine.ToString(), errparse.Token.StartColumn.ToString(), errparse.Message, lvi.ImageIndex)
                    _ErrorList.Add(errorh)
                Next
            End If
            UserControlErrorList1.errorsListViewEX.EndUpdate()

            ' Old indicators and squiggles must be cleared before AddErrorIndicator runs, or
            ' markers from the previous parse would remain next to the new ones.
            ClearIndicatorsInvoke()
            ClearSquiggleLine()
            'redo syntax error bars
            AddErrorIndicator()
        Catch ex As Exception
            ' If anything fails, only the "syntaxerror" line indicators are removed, so no stale
            ' error glyphs stay in the margin.
            Me.SyntaxEditorMain.Document.LineIndicators.Clear("syntaxerror")
        End Try
    End Sub
    ''' <summary>
    ''' Sets the hover tooltip in two cases. Over the indicator margin it shows the stored error
    ''' message. Over text it shows link hints, and while debugging it also shows the current value
    ''' of a variable.
    ''' </summary>
    Private Sub SyntaxEditorMain_ViewMouseHover(ByVal sender As Object, ByVal e As ActiproSoftware.SyntaxEditor.EditorViewMouseEventArgs) Handles SyntaxEditorMain.ViewMouseHover
        'Find the hit test result to determine the context of the cursor
        Select Case e.HitTestResult.Target
            Case ActiproSoftware.SyntaxEditor.SyntaxEditorHitTestTarget.LineIndicatorMargin
                ' Only the first display line of a wrapped document line is handled, so a single
                ' logical line produces one tooltip.
                If e.HitTestResult.DisplayLine.IsFirstForDocumentLine Then
                    If e.HitTestResult.DocumentLine IsNot Nothing Then
                        Dim indicators() As ActiproSoftware.SyntaxEditor.Indicator = e.HitTestResult.DocumentLine.GetAllVisibleIndicators
                        ' Indicators are scanned from last to first, and the loop stops at the
                        ' first "syntaxerror" glyph found. The message comes from _errmsg, escaped
                        ' because the tooltip text is markup.
                        For idx As Integer = indicators.Length - 1 To 0 Step -1
                            Dim i As ActiproSoftware.SyntaxEditor.Indicator = indicators(idx)
                            If i.HasGlyph Then
                                If i.Name = "syntaxerror" Then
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
            Case ActiproSoftware.SyntaxEditor.SyntaxEditorHitTestTarget.Text
                If e.HitTestResult.Token IsNot Nothing Then
                    ' A tooltip already set by another handler is left unchanged.
                    If e.ToolTipText IsNot Nothing Then
                        Return
                    End If
                    Try

                        If e.HitTestResult.Token IsNot Nothing AndAlso e.HitTestResult.Token.Key = "CommentURL" Then
                            e.ToolTipText = SyntaxEditorMain.Document.GetTokenText(e.HitTestResult.Token) & "<br/><b>CTRL + click to follow link</b>"
                        ElseIf e.HitTestResult.Token IsNot Nothing AndAlso e.HitTestResult.Token.Key = "BlockCommentURLToken" Then
                            e.ToolTipText = SyntaxEditorMain.Document.GetTokenText(e.HitTestResult.Token) & "<br/><b>CTRL + click to follow link</b>"
                        ElseIf e.HitTestResult.Token IsNot Nothing AndAlso e.HitTestResult.Token.Key = "FilePathToken" Then
                            e.ToolTipText = SyntaxEditorMain.Document.GetTokenText(e.HitTestResult.Token) & "<br/><b>CTRL + click to open windows explorer</b>"
                        End If

                        ' ButtonItemContinue is enabled only while a debug session is paused, so
                        ' variable values are looked up only then.
                        If ButtonItemContinue.Enabled Then 'when debugging

                            Dim Scope As String = ""
                            If e.HitTestResult.Token.Key.ToLower = "variabletoken" OrElse e.HitTestResult.Token.Key.ToLower = "psautovars" Then
                                Dim varname As String = SyntaxEditorMain.Document.GetTokenText(e.HitTestResult.Token)
                                If varname.ToLower.StartsWith("$global:") Then
                                    ' Each scope prefix is cut one character short, leaving its
                                    ' colon in place, so the later Substring(1) strips either the
                                    ' "$" or that colon. For example, "$global:count" becomes
                                    ' ":count", then "count", and the lookup runs with "-scope
                                    ' global".
                                    varname = varname.Substring(7)
                                    Scope = " -scope global"
                                End If
                                If varname.ToLower.StartsWith("$script:") Then
                                    varname = varname.Substring(7)
                                    Scope = " -scope script"
                                End If
                                If varname.ToLower.StartsWith("$local:") Then
                                    varname = varname.Substring(6)
                                    Scope = " -scope local"
                                End If
                                Dim objResults As Collections.ObjectModel.Collection(Of System.Management.Automation.PSObject)
                                ' Single quotes in the name are doubled so the name stays inside
                                ' the quoted PowerShell string argument. An empty result means the
                                ' variable does not exist in that scope.
                                objResults = _parent.ExecuteSilent("get-variable '" & varname.Substring(1).Replace("'", "''") & "'" & Scope)
                                If objResults.Count = 0 Then
                                    Me.Text = "undefined"
                                Else
                                    Dim var As System.Management.Automation.PSVariable = objResults(0).BaseObject
                                    If var.Value Is Nothing Then
                                        Me.Text = "(Nothing)"
                                    Else
                                        ' The display is chosen by the value's runtime type name.
                                        ' A string is shown escaped, or as "(empty text)" when it
                                        ' is empty. A PSObject shows its underlying type and
                                        ' ToString. Any other value shows its own type and
                                        ' ToString.
                                        Select Case var.Value.GetType.Name.ToLower
                                            Case "string"
                                                Me.Text = ActiproSoftware.SyntaxEditor.IntelliPrompt.EscapeMarkupText(CStr(var.Value))
                                                If Me.Text = "" Then
                                                    Me.Text = "(empty text)"
                                                End If
                                            Case "psobject"
                                                Dim obj As System.Management.Automation.PSObject = var.Value
                                                Me.Text = "Object: " & ActiproSoftware.SyntaxEditor.IntelliPrompt.EscapeMarkupText(obj.BaseObject.GetType.Name) & "<br/>Value: " & ActiproSoftware.SyntaxEditor.IntelliPrompt.EscapeMarkupText(obj.ToString)
                                            Case Else
                                                Me.Text = "Object: " & ActiproSoftware.SyntaxEditor.IntelliPrompt.EscapeMarkupText(var.Value.GetType.Name) & "<br/>Value: " & ActiproSoftware.SyntaxEditor.IntelliPrompt.EscapeMarkupText(var.Value.ToString)
                                        End Select
                                    End If
                                End If
                                ' The value text is routed through the control's Text property
                                ' before it becomes the tooltip, so Text keeps the last hovered
                                ' value.
                                e.ToolTipText = Me.Text
                            End If
                        End If
                    Catch ex As Exception
                        CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
                    End Try
                End If
        End Select
    End Sub
    ''' <summary>
    ''' Selects dot-source run mode. It checks this item and unchecks the other, swaps the Run
    ''' button icon, and saves the choice as the ScriptDotSource user setting.
    ''' </summary>
    Private Sub ButtonItem10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonItem10.Click
        ButtonItem10.Checked = True
        ButtonItem19.Checked = False
        ButtonItemRun.Image = My.Resources.media_play_global_32
        UserSettingValues.SetUserSettingBoolean(UserSettingValues.settingprops.ScriptDotSource, True)
    End Sub

    ''' <summary>
    ''' The opposite of ButtonItem10_Click: it selects normal run mode, restores the standard Run
    ''' icon and saves ScriptDotSource as False.
    ''' </summary>
    Private Sub ButtonItem19_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonItem19.Click
        ButtonItem10.Checked = False
        ButtonItem19.Checked = True
        ButtonItemRun.Image = My.Resources.media_play_32
        UserSettingValues.SetUserSettingBoolean(UserSettingValues.settingprops.ScriptDotSource, False)
    End Sub

    Private Sub ButtonItem7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonItem7.Click
        FindNextBreakpoint()

    End Sub


    ''' <summary>
    ''' A right click over text or a selection opens the context menu, with Paste, Copy, Copy as
    ''' HTML, Append and Cut enabled according to the editor state. A left click in the indicator
    ''' margin either refreshes the errors or toggles a breakpoint. Any left click also closes an
    ''' open member list.
    ''' </summary>
    Public Overrides Sub SyntaxEditorMain_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If e.Button = Windows.Forms.MouseButtons.Right Then
            Select Case Me.SyntaxEditorMain.HitTest(e.Location).Target
                Case ActiproSoftware.SyntaxEditor.SyntaxEditorHitTestTarget.Text, ActiproSoftware.SyntaxEditor.SyntaxEditorHitTestTarget.DocumentSelection
                    Dim myLocation As Point = e.Location
                    If Panel1.Visible Then
                        ' When the function bar is visible, the point is moved down by its height.
                        ' That shifted point is used both for the saved hit test (_htr) and for
                        ' the menu position relative to this control.
                        myLocation.Y = myLocation.Y + Panel1.Height
                    End If
                    _htr = SyntaxEditorMain.HitTest(myLocation)
                    PasteToolStripMenuItem.Enabled = SyntaxEditorMain.SelectedView.CanPaste
                    Dim SelectionPresent As Boolean = (SyntaxEditorMain.SelectedView.SelectedText <> "")
                    CopyAsHTMLSourceToolStripMenuItem.Enabled = SelectionPresent
                    CopyToolStripMenuItem.Enabled = SelectionPresent
                    AppendButtonMenu.Enabled = SelectionPresent
                    CutToolStripMenuItem.Enabled = SelectionPresent
                    ContextMenuStrip1.Show(Me, myLocation)
            End Select
        ElseIf e.Button = Windows.Forms.MouseButtons.Left Then
            Select Case Me.SyntaxEditorMain.HitTest(e.Location).Target
                Case ActiproSoftware.SyntaxEditor.SyntaxEditorHitTestTarget.LineIndicatorMargin
                    Dim offset As Int32 = Me.SyntaxEditorMain.SelectedView.LocationToOffset(e.Location, ActiproSoftware.SyntaxEditor.LocationToPositionAlgorithm.BestFit)
                    Dim line As Int32 = SyntaxEditorMain.Document.OffsetToPosition(offset).Line
                    ' A click on a line that has an error glyph reruns the function scan, and
                    ' reruns the syntax check only when syntax checking is switched on in the
                    ' menu. A click on any other line toggles a breakpoint there.
                    If Me.SyntaxEditorMain.Document.Lines(line).LineIndicators.Contains("syntaxerror") Then
                        _lasterrmsg = ""
                        FunctionList()
                        If SyntaxCheckToolStripMenuItem.Checked Then
                            UserControlErrorList1.ErrorOn = True
                            DoSyntaxCheck()
                        Else
                            UserControlErrorList1.ErrorOn = False
                        End If
                    Else
                        ToggleBreakpoint(line)
                    End If
            End Select
            Try
                If _memberlist.Visible Then
                    _memberlist.Abort()
                End If
            Catch ex As Exception
                CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Resyncs the session's breakpoints when the editor loses focus, but only when not debugging
    ''' and only when _updateBreakpoint shows they have changed.
    ''' </summary>
    Public Sub SyntaxEditorMani_LostFocus(ByVal sender As Object, ByVal args As System.EventArgs) Handles SyntaxEditorMain.LostFocus
        'Changed to check for breakpoints when file is modified.
        If PSP.Components.PlusHost.main.debugState = PSP.Components.PlusHost.main.Enumdebugstate.inactive And _updateBreakpoint Then
            RefreshConsoleBreakpoints(sender, SyntaxEditorMain.Document.Filename)
        End If
    End Sub
    ''' <summary>
    ''' First, if the debugger is active and run-to-cursor is requested, it sets a one-off
    ''' breakpoint at the cursor line and stores its id. Then, if _updateBreakpoint is set, it
    ''' removes the session breakpoints listed for each marked line and sets them again at the line
    ''' where the marker now sits. Breakpoints that were disabled are disabled again afterwards.
    ''' </summary>
    Public Sub RefreshConsoleBreakpoints(ByVal editor As ActiproSoftware.SyntaxEditor.SyntaxEditor, ByVal Usefile As String)
        If PSP.Components.PlusHost.main.debugState = PSP.Components.PlusHost.main.Enumdebugstate.active AndAlso GlobalVars._cursorCheck Then
            ' they want to run to or run to cursor
            Dim Mycollection As Collections.ObjectModel.Collection(Of System.Management.Automation.PSObject)
            ' _toCursor is zero-based, while set-psbreakpoint expects one-based lines, so one is
            ' added.
            Mycollection = _parent.ExecuteSilent("set-psbreakpoint -script '" & Usefile.Replace("'", "''") & "' -line " & _toCursor + 1)
            GlobalVars._cursorid = TryCast(Mycollection(0).BaseObject, System.Management.Automation.LineBreakpoint).Id
        End If
        If _updateBreakpoint = False Then
            Return
        End If
        ' The flag is cleared before any work starts, so later calls do nothing until breakpoints
        ' are marked as changed again.
        _updateBreakpoint = False
        Dim useStringLineBreakPoints As String = Nothing
        Dim ids As String = Nothing
        Dim removeid As String = Nothing
        Dim document As ActiproSoftware.SyntaxEditor.Document = editor.Document
        Dim oldbreakpoint As LineBreakpoint = Nothing
        Dim BPIndicator As CustomBreakpointSpanIndicator = Nothing
        Dim multilinecommand As String = Nothing
        Dim multicount As Int32 = 0
        Dim multipledisablebreakpoint As New System.Collections.Generic.Dictionary(Of Int32, Int32)
        Try
            If document.Filename.Contains(".ps1") Or document.Filename.Contains(".psm1") Then
                Dim i As Int32
                For i = 0 To document.Lines.Count - 1
                    If document.Lines(i).SpanIndicators.Contains("Breakpoint") Then
                        BPIndicator = CType(document.Lines(i).SpanIndicators(0), CustomBreakpointSpanIndicator)
                        'see if this is a multiple line breakpoint
                        multilinecommand = PSP.GlobalVars._mainapp.UserControlBreakpoint1.CheckMultipleBreakpointSet(GlobalVars.breakpintDictionary(Usefile)(BPIndicator.psid).Line, Usefile)
                        'need to take each new line add i+1 puthe , and then take off the last , and ad
                        Dim j As Int32
                        ' Each marker line is added once for every id in the comma list from
                        ' CheckMultipleBreakpointSet, so the same number of breakpoints is created
                        ' again. Example: a marker on line index 4 whose list is "3,7" adds "5,5,"
                        ' to the line list and "3,7," to the id list.
                        For j = 1 To multilinecommand.Split(",").Length
                            useStringLineBreakPoints += i + 1 & ","
                        Next j
                        ids += multilinecommand & ","
                        multicount = PSP.GlobalVars._mainapp.UserControlBreakpoint1.CheckMultipleBreakpointDisable(GlobalVars.breakpintDictionary(Usefile)(BPIndicator.psid).Line, Usefile)
                        If multicount > 0 Then
                            ' The count of disabled breakpoints is stored under the one-based
                            ' line, which matches the Line property of the breakpoints returned
                            ' below.
                            multipledisablebreakpoint.Add(i + 1, multicount)
                        End If
                    End If

                Next
            End If
            ' No marked lines means nothing is removed or set, and the shared editor reference is
            ' left untouched.
            If useStringLineBreakPoints Is Nothing Then
                Return
            End If

            GlobalVars.BreakpointUpdateEditor = Me
            ' Each list was built with a trailing comma, and the last character is cut off here.
            ' Example: "5,5," becomes "5,5".
            useStringLineBreakPoints = useStringLineBreakPoints.Substring(0, useStringLineBreakPoints.Length - 1)
            ids = ids.Substring(0, ids.Length - 1)
            ' RefreshingConsoleBreakpoints is true only while the old ids are removed and the new
            ' breakpoints are set.
            GlobalVars.RefreshingConsoleBreakpoints = True
            _parent.ExecuteSilent("remove-psbreakpoint -id " & ids)
            Dim test As Collections.ObjectModel.Collection(Of PSObject)
            test = _parent.ExecuteSilent("set-psbreakpoint -script '" & document.Filename.Replace("'", "''") & "' -line " & useStringLineBreakPoints)
            'note , this will look up the line number 
            'becuase the line text may have changed so line number need to change because it may now be the wrong statement
            GlobalVars.RefreshingConsoleBreakpoints = False
            For Each m As PSObject In test
                oldbreakpoint = CType(m.BaseObject, LineBreakpoint)
                If multipledisablebreakpoint.ContainsKey(oldbreakpoint.Line) Then
                    removeid += oldbreakpoint.Id & ","
                    If multipledisablebreakpoint(oldbreakpoint.Line) > 1 Then
                        multipledisablebreakpoint(oldbreakpoint.Line) -= 1
                    Else
                        multipledisablebreakpoint.Remove(oldbreakpoint.Line)
                    End If
                End If
            Next
            GlobalVars.BreakpointUpdateEditor = Nothing
            If removeid Is Nothing Then
                Return
            End If
            ' The trailing comma is trimmed and all collected ids are disabled in a single
            ' command.
            removeid = removeid.Substring(0, removeid.Length - 1)
            _parent.ExecuteSilent("disable-psbreakpoint -id " & removeid)
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Looks through the main window's dock items for editors that hold a saved file. It removes
    ''' every session line breakpoint whose script path exactly matches one of those files, then
    ''' sets a new breakpoint for each marked line and writes the new id back into the marker's
    ''' psid. Finally it re-creates this editor's run-to-cursor breakpoint if one is requested.
    ''' </summary>
    Public Sub Refresh_psbreakpoints()
        'Removes and re-sets all psbreakpoints.
        Dim useeditor As UserControlEditorBase = Nothing
        Dim names As String = ""
        Dim openFiles As New Generic.List(Of String)
        Dim mydocuments As New Collections.ObjectModel.Collection(Of ActiproSoftware.SyntaxEditor.Document)
        For Each item As DevComponents.DotNetBar.DockContainerItem In GlobalVars._mainapp.BarMainApp.Items
            If item.Control.Controls.Count > 0 Then
                If TypeOf (item.Control.Controls(0)) Is UserControlEditorBase Then
                    useeditor = CType(item.Control.Controls(0), UserControlEditorBase)
                    names = useeditor.SyntaxEditorMain.Document.Filename
                    ' Editors with an empty filename are skipped, because session breakpoints need
                    ' a script path.
                    If names <> "" Then
                        openFiles.Add(names)
                        mydocuments.Add(useeditor.SyntaxEditorMain.Document)
                    End If
                End If
            End If
        Next
        Dim oldbreakpoint As LineBreakpoint
        Dim breakpoints As Collections.ObjectModel.Collection(Of System.Management.Automation.PSObject) = GlobalVars._mainapp.ExecuteSilent("get-psbreakpoint")
        For i As Int32 = 0 To breakpoints.Count - 1
            ' TryCast leaves non-line breakpoints as Nothing, so command or variable breakpoints
            ' are never removed here.
            oldbreakpoint = TryCast(breakpoints.Item(i).BaseObject, System.Management.Automation.LineBreakpoint)
            If oldbreakpoint IsNot Nothing AndAlso openFiles.Contains(oldbreakpoint.Script) Then
                GlobalVars._mainapp.ExecuteSilent("remove-psbreakpoint -id " & oldbreakpoint.Id)
            End If
        Next
        Dim document As ActiproSoftware.SyntaxEditor.Document
        Dim BPIndicator As CustomBreakpointSpanIndicator
        For Each document In mydocuments
            If document.Filename.Contains(".ps1") Or document.Filename.Contains(".psm1") Then
                For i As Int32 = 0 To document.Lines.Count - 1
                    If document.Lines(i).SpanIndicators.Contains("Breakpoint") Then
                        'this could reference a different document then current post in but should as long as saved file
                        BPIndicator = CType(document.Lines(i).SpanIndicators(0), CustomBreakpointSpanIndicator)
                        ' Document lines are zero-based, so i + 1 is the one-based line. The new
                        ' breakpoint's id replaces the stale one stored on the marker.
                        Dim re As Collections.ObjectModel.Collection(Of System.Management.Automation.PSObject) = GlobalVars._mainapp.ExecuteSilent("set-psbreakpoint -script '" & document.Filename.Replace("'", "''") & "' -line " & i + 1)
                        oldbreakpoint = CType(re.Item(0).BaseObject, System.Management.Automation.LineBreakpoint)
                        BPIndicator.psid = oldbreakpoint.Id
                    End If
                Next
            End If
        Next

        If GlobalVars._cursorCheck Then
            'reset oght (run to cursor)
            Dim re As Collections.ObjectModel.Collection(Of System.Management.Automation.PSObject) = GlobalVars._mainapp.ExecuteSilent("set-psbreakpoint -script '" & Me.SyntaxEditorMain.Document.Filename.Replace("'", "''") & "' -line " & _toCursor + 1)
            oldbreakpoint = CType(re.Item(0).BaseObject, System.Management.Automation.LineBreakpoint)
            GlobalVars._cursorid = oldbreakpoint.Id
        End If
    End Sub

    Private Sub SyntaxEditorMain_DocumentTextChanging(ByVal sender As Object, ByVal e As ActiproSoftware.SyntaxEditor.DocumentModificationEventArgs) Handles SyntaxEditorMain.DocumentTextChanging
        If e.Modification.Type = ActiproSoftware.SyntaxEditor.DocumentModificationType.Insert AndAlso (_quoteText <> "" And False) Then
            Dim dif As Boolean = False
            If e.Modification.StartOffset > _quoteText.Length Then
                If _quoteText.ToLower <> Me.SyntaxEditorMain.Document.GetSubstring(e.Modification.StartOffset - _quoteText.Length, _quoteText.Length).ToLower Then
                    dif = True
                End If
            Else
                dif = True
            End If
            If dif Then
                e.Cancel = True
                Application.DoEvents()
                Try
                    Dim t As String = _quoteText & e.Modification.InsertedText
                    _quoteText = ""
                    Me.SyntaxEditorMain.Document.InsertText(ActiproSoftware.SyntaxEditor.DocumentModificationType.Insert, e.Modification.StartOffset, t)
                Catch ex As Exception
                    CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
                End Try
            End If
            _quoteText = ""
        End If
    End Sub

    ''' <summary>
    ''' Asks for script arguments and stores the entered text in _txtArgument. When the dialog
    ''' returns OK with non-blank text, Delete and Edit are enabled and New is disabled. Any other
    ''' result, including a failure to read the text box, leaves only New enabled.
    ''' </summary>
    Private Sub ButtonArgumentsNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonArgumentsNew.Click

        Using Sd As FormInputBox = New FormInputBox("Enter arguments you want to submit", "Arguments", "")
        Sd.ShowDialog()
        If Sd.DialogResult = Windows.Forms.DialogResult.OK Then
            ' _txtArgument is reset before the read, so a failed read leaves it empty rather than
            ' holding the previous arguments.
            _txtArgument = ""
            Try
                _txtArgument = Sd.TextBoxInput.Text
            Catch ex As Exception
                ButtonArgumentsDelete.Enabled = False
                ButtonArgumentsEdit.Enabled = False
                ButtonArgumentsNew.Enabled = True
                Return
            End Try
            If _txtArgument.Trim() <> "" Then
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
End Class
