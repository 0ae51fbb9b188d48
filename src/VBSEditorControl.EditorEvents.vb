' Handles the editor control's drag-and-drop, caret, mouse-hover, click, key and IntelliPrompt
' events. Dropped files are either opened through the parent (_parent.OpenFile) or inserted as
' text, depending on the modifier keys held. Caret moves refresh the position label. When the
' caret leaves a line, they also flush pending document work guarded by _isDirty and pick the
' enclosing function from _funclist. Hover and Ctrl+click act on "CommentURL" and "FilePathToken"
' tokens and on syntax-error glyphs, whose tooltip uses the shared _errmsg. Failures are logged
' through CLog rather than shown.
Imports System.ComponentModel
Imports ActiproSoftware.SyntaxEditor
Imports DevComponents.DotNetBar
Imports PSP.PermissionCheck
Imports System.Management.Automation
Imports System.Management.Automation.Runspaces
Imports DevComponents.Editors
Imports System.IO

Partial Class VBSEditorControl
    Inherits UserControlEditorBase

    ''' <summary>
    ''' The modifier keys decide the result. Ctrl inserts a hint template or the first path, Shift
    ''' inserts every path one per line, and no modifier opens files of known types or else inserts
    ''' the paths.
    ''' </summary>
    Private Sub SyntaxEditorMain_PasteDragDrop(ByVal sender As Object, ByVal e As ActiproSoftware.SyntaxEditor.PasteDragDropEventArgs) Handles SyntaxEditorMain.PasteDragDrop
        ' Both flags use equality, so holding Shift and Ctrl together matches neither, and the
        ' drop takes the no-modifier branch.
        Dim shiftpressed As Boolean = Control.ModifierKeys = Keys.Shift
        Dim ctrlpressed As Boolean = Control.ModifierKeys = Keys.Control
        If e.DataObject.GetDataPresent(DataFormats.FileDrop) Then
            If shiftpressed Then
                e.DragEventArgs.Effect = DragDropEffects.Link
            ElseIf ctrlpressed Then
                e.DragEventArgs.Effect = DragDropEffects.Copy
            Else
                e.DragEventArgs.Effect = DragDropEffects.Copy
            End If
            ' Every file-drop payload gets this placeholder text for every source; only the
            ' DragDrop case below replaces it with real content.
            e.Text = "Data"
        End If
        ' Only an actual drop is handled further; a paste or drag-over keeps whatever text was set
        ' above.
        Select Case e.Source
            Case PasteDragDropSource.DragDrop
                If e.DataObject.GetDataPresent(DataFormats.FileDrop) Then
                    ' get value:
                    Dim val As Object
                    Dim StoredFile As String = ""
                    Dim theext As String
                    Dim additiontext As String
                    Dim totextfilepath As Object


                    ' special: drop the file name, or the hint text stored for its extension
                    If ctrlpressed Then
                        ' FileDrop data is normally a string array, so only its first element is
                        ' used; an empty array leaves StoredFile as "".
                        val = e.DataObject.GetData(DataFormats.FileDrop)
                        If TypeOf val Is Array Then
                            Dim farray As Array = DirectCast(val, Array)
                            If farray.Length > 0 Then
                                StoredFile = farray(0)
                            End If
                        Else
                            StoredFile = val
                        End If
                        ' The extension is lowercased before building the hint file name, e.g.
                        ' "C:\x\Run.PS1" gives ".ps1" and then ".ps1_shortcut.txt" in the Hints
                        ' folder.
                        theext = System.IO.Path.GetExtension(StoredFile).ToLower()
                        additiontext = theext & "_shortcut.txt"
                        totextfilepath = System.IO.Path.Combine(cGetFolder.GetAppFolder(PermissionChecker.FolderType.Hints), additiontext)
                        Dim readin As String = ReadTextFile(totextfilepath)
                        ' A non-empty hint file is used as a template whose %filename% markers
                        ' become the first dropped path; otherwise the path itself is inserted.
                        If readin <> "" Then
                            e.Text = readin.Replace("%filename%", val(0))
                        Else
                            e.Text = StoredFile
                        End If

                    ElseIf shiftpressed Then
                        Dim val2 As Object
                        val2 = e.DataObject.GetData(DataFormats.FileDrop)
                        If TypeOf val2 Is Array Then
                            Dim farray As Array = DirectCast(val2, Array)
                            ' Cast(Of Object) turns the non-generic Array into an enumerable that
                            ' String.Join can take, calling ToString on each path.
                            e.Text = String.Join(vbNewLine, farray.Cast(Of Object)())
                        Else
                            e.Text = val2
                        End If


                    Else
                        '' special: open known file types, drop the path of others
                        Dim actionedOnce As Boolean = False
                        val = e.DataObject.GetData(DataFormats.FileDrop)
                        If TypeOf val Is Array Then
                            ' Each dropped file is checked, so a multi-file drop can open several
                            ' documents at once.
                            For Each thefile As String In val

                                ' ToLower makes the match case-insensitive, so "Script.PS1" opens
                                ' just like "script.ps1".
                                Select Case System.IO.Path.GetExtension(thefile).ToLower()
                                    Case ".ps1", ".psm1", ".psd1", ".xml", ".ps1xml", ".vb",
                                         ".cs", ".htm", ".html", ".vbs", ".txt", ".sql"
                                        _parent.OpenFile(thefile)
                                        actionedOnce = True
                                    Case Else
                                End Select
                            Next
                        Else
                            ' only one file dropped
                            Select Case System.IO.Path.GetExtension(val).ToLower()
                                Case ".ps1", ".psm1", ".psd1", ".xml", ".ps1xml", ".vb",
                                         ".cs", ".htm", ".html", ".vbs", ".txt", ".sql"
                                    _parent.OpenFile(val)
                                    actionedOnce = True
                                Case Else
                            End Select
                        End If

                        ' Once at least one file was opened, Nothing suppresses insertion. Files
                        ' of unknown types in the same drop are then neither opened nor inserted.
                        If actionedOnce Then
                            e.Text = Nothing

                        Else
                            ' otherwise just drop path's
                            If TypeOf val Is Array Then
                                Dim farray As Array = DirectCast(val, Array)
                                e.Text = String.Join(vbNewLine, farray.Cast(Of Object)())
                            Else
                                e.Text = val
                            End If
                        End If

                    End If
                End If
        End Select
    End Sub

    Private Sub SyntaxEditorMain_SelectionChanged(sender As Object, e As SelectionEventArgs) Handles SyntaxEditorMain.SelectionChanged
        '' indicate caret position
        Try
            If Not Me.ParentForm Is Nothing Then
                ' If the parent form is not a PSPlusApp, the conversion throws and is logged, and
                ' the line-change logic below still runs.
                Dim _pParent As PSPlusApp = Me.ParentForm
                Dim linetxt As String = "Line " + CStr(e.CaretDocumentPosition.Line + 1) + " Char " + CStr(e.CaretDocumentPosition.Character + 1)
                _pParent.LabelPosition.Text = linetxt
            End If
        Catch exception As Exception
            CLog.WriteLog("Error :" + exception.Message + vbNewLine + exception.Source + vbNewLine + exception.StackTrace)
        End Try

        ' Deferred work runs when the caret changes line. Clearing _isDirty before DoDocChange
        ' means a burst of edits on one line triggers a single refresh.
        If e.LastCaretDocumentPosition.Line <> e.CaretDocumentPosition.Line Then
            '' fire when we change line
            If _isDirty Then
                _isDirty = False
                DoDocChange()
            End If

            If Panel1.Visible Then
                '' check function list ( only when panel1 is visible )
                Dim foundfunc As String = ""
                For Each lekey As String In _funclist.Keys
                    If _funclist(lekey).StartOffset > e.CaretDocumentPosition.Line Then
                        ComboBoxEx1.Text = foundfunc
                        Return
                    Else
                        If _funclist(lekey).StartOffset <= e.CaretDocumentPosition.Line AndAlso
                       _funclist(lekey).EndOffset >= e.CaretDocumentPosition.Line Then
                            foundfunc = lekey
                        End If
                    End If
                Next
                ' Reached when no entry starts after the caret. The text stays empty if no entry
                ' encloses the caret line.
                ComboBoxEx1.Text = foundfunc
            End If
        End If
    End Sub

    ''' <summary>
    ''' Supplies hover tooltips for syntax-error glyphs in the indicator margin and for URL or
    ''' file-path tokens in the text.
    ''' </summary>
    Private Sub SyntaxEditorMain_ViewMouseHover(ByVal sender As Object, ByVal e As EditorViewMouseEventArgs) Handles SyntaxEditorMain.ViewMouseHover
        Select Case e.HitTestResult.Target
            Case SyntaxEditorHitTestTarget.LineIndicatorMargin
                ' Only the first display line of a wrapped document line is checked, so the
                ' tooltip is offered once per document line.
                If e.HitTestResult.DisplayLine.IsFirstForDocumentLine Then
                    If e.HitTestResult.DocumentLine IsNot Nothing Then
                        Dim indicator As Indicator = Nothing

                        ' Get all the visible indicators on the line
                        Dim indicators() As Indicator = e.HitTestResult.DocumentLine.GetAllVisibleIndicators
                        Dim i As Integer
                        ' Scans from the last visible indicator backwards and stops at the first
                        ' glyph named "syntaxerror". The text comes from the shared _errmsg, not
                        ' from that line.
                        For i = indicators.Length - 1 To 0 Step -1
                            indicator = indicators(i)
                            If indicator.HasGlyph AndAlso indicator.Name = "syntaxerror" Then
                                ' can offer tooltip.
                                Try
                                    ' The message is escaped because tooltip text is parsed as
                                    ' markup, so characters such as "<" in _errmsg display
                                    ' literally.
                                    e.ToolTipText = String.Format(My.Resources.Messages.LineContainsError, IntelliPrompt.EscapeMarkupText(_errmsg)) ' hover
                                Catch ex As Exception
                                    CLog.WriteLog("Error :" + ex.Message + vbNewLine + ex.Source + vbNewLine + ex.StackTrace)
                                End Try

                                Exit For
                            End If
                        Next
                    End If
                End If
            Case SyntaxEditorHitTestTarget.Text
                If e.HitTestResult.Token IsNot Nothing Then
                    ' show URL 
                    If e.ToolTipText Is Nothing Then
                        ' not already handled
                        Try
                            If e.HitTestResult.Token IsNot Nothing Then
                                If e.HitTestResult.Token.Key = "CommentURL" Then
                                    ' Tooltip markup accepts <br/> and <b>, giving the token text
                                    ' with a bold hint underneath.
                                    e.ToolTipText = SyntaxEditorMain.Document.GetTokenText(e.HitTestResult.Token) + "<br/><b>CTRL + click to follow link</b>"
                                ElseIf e.HitTestResult.Token.Key = "FilePathToken" Then
                                    e.ToolTipText = SyntaxEditorMain.Document.GetTokenText(e.HitTestResult.Token) + "<br/><b>CTRL + click to open windows explorer</b>"
                                End If

                            End If
                        Catch ex As Exception
                            CLog.WriteLog("Error :" + ex.Message + vbNewLine + ex.Source + vbNewLine + ex.StackTrace)
                        End Try
                    End If
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Shift+Enter reformats the whole document. Ctrl+G is cancelled so no character is typed, and
    ''' the go-to-line form opens instead.
    ''' </summary>
    Private Sub SyntaxEditorMain_KeyTyped(sender As Object, e As KeyTypedEventArgs) Handles SyntaxEditorMain.KeyTyped
        If e.KeyData = (Keys.Shift Or Keys.Enter) Then
            FormatDocument()
        ElseIf e.KeyData = (Keys.Control Or Keys.G) Then
            e.Cancel = True
            Me.SyntaxEditorMain.ShowGoToLineForm(Me)
        End If

        ' Masking with KeyCode ignores modifiers, so Enter alone, Shift+Enter and Ctrl+Enter all
        ' close an open member list and parameter info.
        If (e.KeyData And Keys.KeyCode) = Keys.Enter Then
            If Me.SyntaxEditorMain.IntelliPrompt.MemberList.Visible Then
                Me.SyntaxEditorMain.IntelliPrompt.MemberList.Abort()
            End If

            If Me.SyntaxEditorMain.IntelliPrompt.ParameterInfo.Visible Then
                Me.SyntaxEditorMain.IntelliPrompt.ParameterInfo.Hide()
            End If
        End If

    End Sub

    Private Sub SyntaxEditorMain_DocumentTextChanging(ByVal sender As Object, ByVal e As DocumentModificationEventArgs) Handles SyntaxEditorMain.DocumentTextChanging
        If e.Modification.Type = DocumentModificationType.Text Then

        End If
    End Sub

    ''' <summary>
    ''' Ctrl+left-click on a URL token opens it through the shell, and on a file-path token opens
    ''' Explorer. Cancelling the event keeps the click from also moving the caret or selection.
    ''' </summary>
    Private Sub SyntaxEditorMain_ViewMouseDown(ByVal sender As Object, ByVal e As EditorViewMouseEventArgs) Handles SyntaxEditorMain.ViewMouseDown
        Try

            If e.HitTestResult.Token IsNot Nothing AndAlso e.HitTestResult.Token.Key = "CommentURL" Then
                ' Requires Ctrl alone; Ctrl+Shift+click does nothing here.
                If e.Button = MouseButtons.Left And Control.ModifierKeys = Keys.Control Then
                    e.Cancel = True
                    Process.Start(Me.SyntaxEditorMain.Document.GetTokenText(e.HitTestResult.Token))
                    Exit Sub
                End If
            ElseIf e.HitTestResult.Token IsNot Nothing AndAlso e.HitTestResult.Token.Key = "FilePathToken" Then
                If e.Button = MouseButtons.Left And Control.ModifierKeys = Keys.Control Then
                    e.Cancel = True
                    ' open explorer window with that file/folder selected
                    Dim filepath As String = Me.SyntaxEditorMain.Document.GetTokenText(e.HitTestResult.Token)
                    ' check if file/folder exists
                    If Not System.IO.File.Exists(filepath) _
                        AndAlso Not System.IO.Directory.Exists(filepath) Then
                        ' try to resolve powershell file path
                        Try
                            ' pass the path as a single-quoted literal
                            Dim quotedpath As String = filepath
                            ' PowerShell treats the ASCII apostrophe and these typographic single
                            ' quotes as single-quote delimiters, and each is escaped by doubling.
                            ' For example, O'Neil becomes 'O''Neil'.
                            For Each quotechar As Char In {"'"c, ChrW(&H2018), ChrW(&H2019), ChrW(&H201A), ChrW(&H201B)}
                                quotedpath = quotedpath.Replace(quotechar.ToString(), New String(quotechar, 2))
                            Next
                            ' An empty result is treated as unresolvable. If resolve-path throws,
                            ' the error is logged and the original path goes on to the existence
                            ' checks below.
                            Dim resolvedpath As String = _parent.ExecuteSilentReturnString("resolve-path '" + quotedpath + "'")
                            If resolvedpath = "" Then
                                MessageBoxEx.Show("Unable to resolve path """ + filepath + """.", "Path not found", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                                Exit Sub
                            Else
                                filepath = resolvedpath
                            End If
                        Catch ex As Exception
                            CLog.WriteLog("Error :" + ex.Message + vbNewLine + ex.Source + vbNewLine + ex.StackTrace)
                        End Try
                    End If
                    ' exists ?

                    If System.IO.Directory.Exists(filepath) Then


                        ' A folder is opened directly in Explorer.
                        Dim psi As ProcessStartInfo = New ProcessStartInfo()
                        psi.Arguments = filepath
                        psi.FileName = "explorer.exe"

                        Process.Start(psi)
                    ElseIf System.IO.File.Exists(filepath) Then
                        Dim psi As ProcessStartInfo = New ProcessStartInfo()
                        ' For a file, "/select," opens the containing folder with the file
                        ' highlighted.
                        psi.Arguments = "/select," + filepath
                        psi.FileName = "explorer.exe"

                        Process.Start(psi)
                    Else
                        ' Shown when neither a folder nor a file exists, even after PowerShell
                        ' resolution.
                        MessageBoxEx.Show("Path """ + filepath + """ not found.", "Path not found", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                    End If

                    Exit Sub

                End If
            ElseIf e.HitTestResult.Target = SyntaxEditorHitTestTarget.LineIndicatorMargin Then
                Dim myline As DocumentLine = e.HitTestResult.DocumentLine
                Exit Sub
            End If
        Catch exc As Exception
            CLog.WriteLog("Error :" + exc.Message + vbNewLine + exc.Source + vbNewLine + exc.StackTrace)
        End Try

    End Sub

    ''' <summary>
    ''' Collapses every "CodeBlockRegion" node once, after the first automatic outlining pass.
    ''' _hasInit keeps later passes from collapsing regions the user has since expanded.
    ''' </summary>
    Private Sub SyntaxEditorMain_DocumentAutomaticOutliningComplete(sender As Object, e As DocumentModificationEventArgs) Handles SyntaxEditorMain.DocumentAutomaticOutliningComplete
        If _hasInit Then Exit Sub
        SyntaxEditorMain.Document.Outlining.RootNode.CollapseDescendants("CodeBlockRegion")
        _hasInit = True
    End Sub

    Private Sub SyntaxEditorMain_IntelliPromptParameterInfoSelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs)
        ' Rebuilds the info text only for a FuncDef context, using the overload now selected and
        ' the current parameter index. The popup is then resized at its existing location to fit
        ' the new text.
        If Me.SyntaxEditorMain.IntelliPrompt.ParameterInfo.Visible And TypeOf Me.SyntaxEditorMain.IntelliPrompt.ParameterInfo.Context Is PSP.Components.EditorSnapin.FuncDef Then
            Me.SyntaxEditorMain.IntelliPrompt.ParameterInfo.Info(Me.SyntaxEditorMain.IntelliPrompt.ParameterInfo.SelectedIndex) = TypeLib.GetQuickInfoForFunctionDeclaration(Me.SyntaxEditorMain, CType(Me.SyntaxEditorMain.IntelliPrompt.ParameterInfo.Context, PSP.Components.EditorSnapin.FuncDef), Me.SyntaxEditorMain.IntelliPrompt.ParameterInfo.ParameterIndex, Me.SyntaxEditorMain.IntelliPrompt.ParameterInfo.SelectedIndex)
            Me.SyntaxEditorMain.IntelliPrompt.ParameterInfo.MeasureAndResize(Me.SyntaxEditorMain.IntelliPrompt.ParameterInfo.Bounds.Location)
        End If
    End Sub

    ''' <summary>
    ''' Dispatches on the link prefix. "F1:" opens help, "wmi:" inserts the text after the prefix in
    ''' place of the current token, and any other link shows a fixed message.
    ''' </summary>
    Private Sub SyntaxEditorMain_IntelliPromptTipLinkClick(ByVal sender As Object, ByVal e As IntelliPromptTipLinkClickEventArgs) Handles SyntaxEditorMain.IntelliPromptTipLinkClick
        If e.HRef.StartsWith("F1:") Then
            ' help redirected from Tooltip window to higher level action in MainForm
            Me.SyntaxEditorMain.IntelliPrompt.MemberList.Abort()
            Try
                ' Strips the three-character prefix, e.g. "F1:Get-Item" gives the topic
                ' "Get-Item".
                Dim topic As String = e.HRef.Substring(3)

                GlobalVars._mainapp.ShowHelpForTopic(topic)
            Catch ex As Exception
                CLog.WriteLog("Error :" + ex.Message + vbNewLine + ex.Source + vbNewLine + ex.StackTrace)
            End Try
        ElseIf e.HRef.StartsWith("wmi:") Then
            Dim subcommand As Object = e.HRef.Substring(4)
            Dim token As TokenBase = CType(Me.SyntaxEditorMain.SelectedView.GetCurrentToken(), TokenBase)
            ' Chooses the token to replace. Unless the current token's ID is 0, the stream steps
            ' back once, then moves forward once for each ID of 1 it meets, at most twice.
            If token.ID <> 0 Then
                Dim tokenStream As TokenStream = Me.SyntaxEditorMain.Document.GetTokenStream(token)
                token = tokenStream.ReadReverse()
                If token.ID = 1 Then
                    token = tokenStream.Read()
                    If token.ID = 1 Then
                        token = tokenStream.Read()
                    End If
                End If
            End If

            Me.SyntaxEditorMain.Document.ReplaceText(DocumentModificationType.Undefined, New TextRange(token.StartOffset, token.EndOffset), subcommand)
            Me.Focus()
            ' Processes pending window messages, including the focus change, before the
            ' autocomplete trigger reopens the member list.
            Application.DoEvents()
            languageHelper.DoTrigger("autocomplete2", Me.SyntaxEditorMain, _memberlist, "", "")

        Else
            MessageBoxEx.Show("This could open a more detailed help window or redirect to some reference web site",
                    "Editor",
                    MessageBoxButtons.OK,
                    MessageBoxIcon.Information)
        End If

    End Sub

    Private Sub SyntaxEditorMain_IntelliPromptTipImageRequested(ByVal sender As Object, ByVal e As IntelliPromptTipImageRequestedEventArgs) Handles SyntaxEditorMain.IntelliPromptTipImageRequested
        ' Matched case-insensitively, so "F1" or "f1" sources get the help icon; other sources get
        ' no image.
        Select Case e.Source.ToLower()

            Case "f1"

                e.Image = My.Resources.help2
        End Select
    End Sub

    Private Sub SyntaxEditorMain_MouseDown(sender As Object, e As MouseEventArgs) Handles SyntaxEditorMain.MouseDown

        ' Any tooltip from ToolTip1 still showing is dismissed on the next mouse press in the
        ' editor.
        If ToolTip1.Active Then
            ToolTip1.Hide(SyntaxEditorMain) ' previously displayed tooltip
        End If
    End Sub

    ''' <summary>
    ''' Returns True for parse errors this control reports itself. no_with_block is ignored
    ''' silently, no_parent writes a status message built from ErrorData, and any other code returns
    ''' False so the caller handles it.
    ''' </summary>
    Private Function HandleError(ByRef ergebnis As PSP.Components.EditorVBS.cParsePositionInfo) As Boolean
        ' return true if handled, false if not
        On Error Resume Next

        Select Case ergebnis.ErrorCode
            Case PSP.Components.EditorVBS.cParsePositionInfo.errorcodes.no_with_block
                Return True
            Case PSP.Components.EditorVBS.cParsePositionInfo.errorcodes.no_parent
                WriteStatus(String.Format("This object is based on another object named ""{0}"".|This object could not be found.", ergebnis.ErrorData))
                Return True
            Case Else
                Return False
        End Select

    End Function

End Class
