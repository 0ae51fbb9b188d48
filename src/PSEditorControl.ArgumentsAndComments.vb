' Handles the PowerShell editor control's user actions: editing the run-argument string,
' reformatting while keeping the caret and scroll position, completing unfinished constructs from
' parser errors, key shortcuts, the function drop-down and context-menu commands. The argument
' handlers share the field _txtArgument and keep New enabled exactly when Edit and Delete are
' disabled. AutoCompleteCharacters parses the whole text and maps the parser's error id to an
' insertion. It then re-parses and undoes its own edits when the same error remains. The field
' position, set by the curly-brace completion, changes how a later do-while completion writes its
' text. FormatDocument relies on the global state GlobalVars.keytoken and
' GlobalVars.keytokenoffset.
Imports PSP.Components.CodeExpansion

Partial Friend Class PSEditorControl

    Inherits UserControlEditorBase

#Region "Function ArgumentsButton/New/Execute/CommandClick/Clear"

#Region "Buttons"

    ''' <summary>
    ''' Opens the argument prompt pre-filled with the current _txtArgument. In every branch Edit and
    ''' Delete get the same Enabled value and New gets the opposite, so only one of the two paths is
    ''' offered at a time.
    ''' </summary>
    Private Sub ButtonArgumentsEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonArgumentsEdit.Click


        Using argfm As New FormInputBox("Enter arguments you want to submit", "Arguments", _txtArgument)
        argfm.ShowDialog()
        If argfm.DialogResult = Windows.Forms.DialogResult.OK Then
            Try
                ' If reading the box throws, _txtArgument keeps its previous value but the buttons
                ' fall back to the no-argument state.
                _txtArgument = argfm.TextBoxInput.Text
            Catch ex As Exception
                Me.ButtonArgumentsDelete.Enabled = False
                Me.ButtonArgumentsEdit.Enabled = False
                Me.ButtonArgumentsNew.Enabled = True
                Return
            End Try

            ' An argument of only whitespace counts as none, so the buttons return to the New
            ' state, though _txtArgument still holds the spaces.
            If _txtArgument.Trim <> "" Then
                Me.ButtonArgumentsDelete.Enabled = True
                Me.ButtonArgumentsEdit.Enabled = True
                Me.ButtonArgumentsNew.Enabled = False
            Else
                Me.ButtonArgumentsDelete.Enabled = False
                Me.ButtonArgumentsEdit.Enabled = False
                Me.ButtonArgumentsNew.Enabled = True
            End If
        Else
            ' On Cancel the typed text never reaches _txtArgument, and Edit and Delete are left
            ' enabled.
            Me.ButtonArgumentsDelete.Enabled = True
            Me.ButtonArgumentsEdit.Enabled = True
            Me.ButtonArgumentsNew.Enabled = False
        End If
        End Using
    End Sub

    ''' <summary>
    ''' Restores the state where only New is enabled, the same as the blank-input branch of the edit
    ''' handler.
    ''' </summary>
    Private Sub ButtonArgumentsDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonArgumentsDelete.Click
        _txtArgument = ""
        Me.ButtonArgumentsDelete.Enabled = False
        Me.ButtonArgumentsEdit.Enabled = False
        Me.ButtonArgumentsNew.Enabled = True
    End Sub

#End Region
#End Region

    ''' <summary>
    ''' Runs the document language's formatter while keeping the caret at the same place relative to
    ''' its token and the caret line at the same height in the view.
    ''' </summary>
    Public Overrides Sub FormatDocument()
        Try
            Dim currentsguoffset As Object
            Dim currlinenumber As Integer
            Dim firstline As Integer
            Dim currentcursorlineoffset As Integer
            ' Saves the token under the caret and the caret's distance into it, so the caret can
            ' be put back relative to that token after formatting shifts the text.
            GlobalVars.keytoken = Me.SyntaxEditorMain.SelectedView.GetCurrentToken()
            currentsguoffset = Me.SyntaxEditorMain.Caret.Offset - GlobalVars.keytoken.StartOffset
            currlinenumber = Me.SyntaxEditorMain.SelectedView.CurrentDisplayLine.Index
            firstline = Me.SyntaxEditorMain.SelectedView.FirstVisibleDisplayLineIndex
            currentcursorlineoffset = currlinenumber - firstline
            ' Painting stays suspended across the reformat and caret move. ResumePainting sits
            ' after the Try so it runs whether or not a step throws.
            Me.SyntaxEditorMain.SuspendPainting()
            Me.SyntaxEditorMain.Document.Language.FormatDocument(Me.SyntaxEditorMain.Document)
            ' When the caret was on the document end token, the anchor offset becomes the new
            ' document length.
            If GlobalVars.keytoken.Key.ToLower = "documentendtoken" Then
                Try
                    GlobalVars.keytokenoffset = Me.SyntaxEditorMain.Document.Length
                Catch ex As Exception
                    CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
                End Try
            End If

            ' The caret goes to the anchor GlobalVars.keytokenoffset plus the saved distance into
            ' the token. Apart from the document-end case, this method does not set the anchor
            ' itself.
            Me.SyntaxEditorMain.Caret.Offset = GlobalVars.keytokenoffset + currentsguoffset
            currlinenumber = Me.SyntaxEditorMain.Document.Lines.IndexOf(GlobalVars.keytokenoffset)

            currentcursorlineoffset = currlinenumber - currentcursorlineoffset
            If currentcursorlineoffset < 0 Then
                currentcursorlineoffset = 0
            End If
            Me.SyntaxEditorMain.SelectedView.FirstVisibleDisplayLineIndex = currentcursorlineoffset


        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
        End Try
        Me.SyntaxEditorMain.ResumePainting()


    End Sub

    ''' <summary>
    ''' Tries to finish an unfinished PowerShell construct: parses the whole text and, for a
    ''' recognised error id, inserts the missing text. Returns True only when the re-parse no longer
    ''' reports the same error at the same place; every other path returns False.
    ''' </summary>
    Private Function AutoCompleteCharacters() As Boolean
        Dim endstm As String = ""
        Try
            Dim pr As System.Management.Automation.RuntimeException = Parser.ParseCode2(Me.SyntaxEditorMain.Document.Text.TrimEnd)
            ' Only parse errors that carry an invocation position are handled. No error, or any
            ' other kind of error, falls through to the final return of False.
            If pr IsNot Nothing AndAlso pr.ErrorRecord IsNot Nothing AndAlso pr.ErrorRecord.InvocationInfo IsNot Nothing AndAlso (TypeOf pr.GetBaseException Is System.Management.Automation.IncompleteParseException OrElse TypeOf pr.GetBaseException Is System.Management.Automation.ParseException) AndAlso _
                pr.ErrorRecord.InvocationInfo.PositionMessage IsNot Nothing Then
                ' The caret line is zero-based and ScriptLineNumber is one-based, hence the +1.
                ' Completion goes ahead when the caret is on the error line, or above it for a
                ' ParseException; Exit Function returns False without touching the text.
                If Me.SyntaxEditorMain.Caret.DocumentPosition.Line + 1 <> pr.ErrorRecord.InvocationInfo.ScriptLineNumber Then
                    If Me.SyntaxEditorMain.Caret.DocumentPosition.Line + 1 >= pr.ErrorRecord.InvocationInfo.ScriptLineNumber OrElse endstm <> "" OrElse Not TypeOf pr.GetBaseException Is System.Management.Automation.ParseException Then

                        Exit Function

                    End If

                End If
                ' From here every exit resumes painting, including the Catch below.
                Me.SyntaxEditorMain.SuspendPainting()
                ' The text before any edit, which a completion that does not help returns to.
                Dim original As String = Me.SyntaxEditorMain.Document.Text
                ' Converts the one-based ScriptLineNumber into the zero-based index used by
                ' Document.Lines.
                Dim linenumber As Integer = pr.ErrorRecord.InvocationInfo.ScriptLineNumber - 1
                ' _errmsg holds the parser's position text minus its first character, followed by
                ' the message.
                _errmsg = pr.ErrorRecord.InvocationInfo.PositionMessage.Substring(1) & vbNewLine & pr.Message

                ' Error ids are compared in lower case. Each branch inserts at the caret unless it
                ' moves the caret first. Selection.Collapse after each ReplaceSelectedText leaves
                ' a plain caret, so a following insert adds text instead of replacing what was
                ' just written.
                Dim errorid As String = pr.ErrorRecord.FullyQualifiedErrorId.ToLower
                If errorid = "missingendcurlybrace" Then

                    ' The column is the open brace's own, so the caret goes just after it.
                    Me.SyntaxEditorMain.Caret.Offset = Me.SyntaxEditorMain.Document.Lines(linenumber).StartOffset + pr.ErrorRecord.InvocationInfo.OffsetInLine
                    ' Two line breaks, then the closing brace, leave an open line between the
                    ' braces. The caret goes back two lines to that open line, and a tab indents
                    ' it.
                    Me.SyntaxEditorMain.SelectedView.InsertLineBreak()
                    Me.SyntaxEditorMain.SelectedView.InsertLineBreak()
                    Me.SyntaxEditorMain.SelectedView.ReplaceSelectedText(Nothing, "}" & vbNewLine)
                    Me.SyntaxEditorMain.SelectedView.Selection.Collapse()
                    ' The caret position after the closing brace is kept in the field position,
                    ' which the missingwhileoruntilindowhile branch below checks.
                    position = Me.SyntaxEditorMain.Caret.DocumentPosition
                    Me.SyntaxEditorMain.SelectedView.GoToLine(Me.SyntaxEditorMain.Caret.DocumentPosition.Line - 2)
                    Me.SyntaxEditorMain.SelectedView.ReplaceSelectedText(Nothing, vbTab)
                    Me.SyntaxEditorMain.SelectedView.Selection.Collapse()
                ElseIf errorid = "missingendparenthesisinexpression" Then

                    ' The closing parenthesis is added at the caret, not at the reported column.
                    Me.SyntaxEditorMain.SelectedView.ReplaceSelectedText(Nothing, ")")
                    Me.SyntaxEditorMain.SelectedView.Selection.Collapse()
                ElseIf errorid = "missingendparenthesisafterstatement" Then

                    Me.SyntaxEditorMain.SelectedView.ReplaceSelectedText(Nothing, ")")
                    Me.SyntaxEditorMain.SelectedView.Selection.Collapse()
                ElseIf errorid = "singlequoteexpectedatendofstring" Then

                    Dim ch As String = "'"
                    Me.SyntaxEditorMain.SelectedView.ReplaceSelectedText(Nothing, ch)
                    Me.SyntaxEditorMain.SelectedView.Selection.Collapse()

                ElseIf errorid = "endoflineinstring" Then

                    ' The double quote is the fallback when the character at the reported column
                    ' cannot be read.
                    Dim ch As String = """"
                    Try
                        ' OffsetInLine is one-based, so OffsetInLine - 1 indexes the character at
                        ' the reported column. That character is kept when it is itself a quote.
                        ch = pr.ErrorRecord.InvocationInfo.Line.Substring(pr.ErrorRecord.InvocationInfo.OffsetInLine - 1, 1)
                    Catch ex As Exception
                        CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
                    End Try
                    ' Otherwise the quote that appears first on the line is used, or a single
                    ' quote when the line has no double quote. For Write-Host "it's, the double
                    ' quote at index 11 precedes the single quote at 14, so a double quote is
                    ' inserted.
                    If ch <> """" AndAlso ch <> "'" Then
                        Dim txt As String = pr.ErrorRecord.InvocationInfo.Line
                        Dim dbidx As Integer = txt.IndexOf("""")
                        Dim slidx As Integer = txt.IndexOf("'")
                        If dbidx = -1 Then
                            ch = "'"
                        ElseIf slidx = -1 Then
                            ch = """"
                        ElseIf dbidx < slidx Then
                            ch = """"
                        Else
                            ch = "'"
                        End If
                    End If
                    Me.SyntaxEditorMain.SelectedView.ReplaceSelectedText(Nothing, ch)
                    Me.SyntaxEditorMain.SelectedView.Selection.Collapse()

                ElseIf errorid = "missingfunctionbody" Then

                    ' A function body, a statement block and a switch block each get only an
                    ' opening brace, with no closing brace.
                    Me.SyntaxEditorMain.SelectedView.ReplaceSelectedText(Nothing, " {")
                    Me.SyntaxEditorMain.SelectedView.Selection.Collapse()

                ElseIf errorid = "missingstatementblock" Then

                    Me.SyntaxEditorMain.SelectedView.ReplaceSelectedText(Nothing, " {")
                    Me.SyntaxEditorMain.SelectedView.Selection.Collapse()

                ElseIf errorid = "missingcurlybraceinswitchstatement" Then

                    Me.SyntaxEditorMain.SelectedView.ReplaceSelectedText(Nothing, " {")
                    Me.SyntaxEditorMain.SelectedView.Selection.Collapse()

                ElseIf errorid = "missingloopstatement" Then

                    ' A bare do gets a full do-while skeleton with an indented empty body; any
                    ' other loop keyword gets only an opening brace.
                    Dim curword As String = Me.SyntaxEditorMain.SelectedView.GetCurrentWordText.ToLower
                    If curword = "do" Then

                        Me.SyntaxEditorMain.SelectedView.ReplaceSelectedText(Nothing, " {")
                        Me.SyntaxEditorMain.SelectedView.Selection.Collapse()
                        Me.SyntaxEditorMain.SelectedView.InsertLineBreak()
                        Me.SyntaxEditorMain.SelectedView.InsertLineBreak()
                        Me.SyntaxEditorMain.SelectedView.ReplaceSelectedText(Nothing, "} While ($condition -eq $false)" & vbNewLine)
                        Me.SyntaxEditorMain.SelectedView.Selection.Collapse()
                        ' After the While line the caret is two lines below the empty body line,
                        ' which is then indented.
                        Me.SyntaxEditorMain.SelectedView.GoToLine(Me.SyntaxEditorMain.Caret.DocumentPosition.Line - 2)
                        Me.SyntaxEditorMain.SelectedView.ReplaceSelectedText(Nothing, vbTab)
                        Me.SyntaxEditorMain.SelectedView.Selection.Collapse()
                    Else

                        Me.SyntaxEditorMain.SelectedView.ReplaceSelectedText(Nothing, " {")
                        Me.SyntaxEditorMain.SelectedView.Selection.Collapse()
                    End If
                ElseIf errorid = "missingswitchconditionexpression" Then

                    ' Adds an empty-string case with an empty block, indented by a tab, after a
                    ' blank line.
                    Me.SyntaxEditorMain.SelectedView.InsertLineBreak()
                    Me.SyntaxEditorMain.SelectedView.InsertLineBreak()
                    Me.SyntaxEditorMain.SelectedView.ReplaceSelectedText(Nothing, vbTab & """"" { }")
                    Me.SyntaxEditorMain.SelectedView.Selection.Collapse()

                ElseIf errorid = "missingwhileoruntilindowhile" Then

                    ' position is set by the curly-brace branch above. When it is set, the While
                    ' clause goes just before the reported column on the error line; otherwise a
                    ' closing brace and While clause go on a new line after a blank one.
                    If Not position = Nothing Then
                        ' The -1 places the caret before the reported column, unlike the
                        ' curly-brace case, which places it after.
                        Me.SyntaxEditorMain.Caret.Offset = Me.SyntaxEditorMain.Document.Lines(linenumber).StartOffset + pr.ErrorRecord.InvocationInfo.OffsetInLine - 1
                        Me.SyntaxEditorMain.SelectedView.ReplaceSelectedText(Nothing, " While ($condition -eq $false)" & vbNewLine)
                    Else

                        Me.SyntaxEditorMain.SelectedView.InsertLineBreak()
                        Me.SyntaxEditorMain.SelectedView.InsertLineBreak()
                        Me.SyntaxEditorMain.SelectedView.ReplaceSelectedText(Nothing, "} While ($condition -eq $false)" & vbNewLine)

                    End If
                    Me.SyntaxEditorMain.SelectedView.Selection.Collapse()
                    ' Both paths then go back two lines and indent that line with a tab.
                    Me.SyntaxEditorMain.SelectedView.GoToLine(Me.SyntaxEditorMain.Caret.DocumentPosition.Line - 2)

                    Me.SyntaxEditorMain.SelectedView.ReplaceSelectedText(Nothing, vbTab)
                    Me.SyntaxEditorMain.SelectedView.Selection.Collapse()
                ElseIf errorid = "missingopenparenthesisafterkeyword" Then

                    ' When the caret is not on a word, the keyword is taken from the parser's
                    ' message, which quotes it.
                    Dim curword As String = Me.SyntaxEditorMain.SelectedView.GetCurrentWordText.ToLower
                    If curword.Trim = "" Then
                        Dim msg As String = pr.ErrorRecord.Exception.Message.ToLower
                        If msg.Contains("'while'") Then
                            curword = "while"
                        ElseIf msg.Contains("'for'") Then
                            curword = "for"
                        End If
                    End If
                    ' for and while get a sample condition; any other keyword gets only a space.
                    Select Case curword
                        Case "for"
                            Me.SyntaxEditorMain.SelectedView.ReplaceSelectedText(Nothing, " ($x=0; $x -lt 10; $x++) ")
                            Me.SyntaxEditorMain.SelectedView.Selection.Collapse()
                        Case "while"
                            Me.SyntaxEditorMain.SelectedView.ReplaceSelectedText(Nothing, " ($x -lt 10) ")
                            Me.SyntaxEditorMain.SelectedView.Selection.Collapse()

                        Case Else
                            Me.SyntaxEditorMain.SelectedView.ReplaceSelectedText(Nothing, " ")
                            Me.SyntaxEditorMain.SelectedView.Selection.Collapse()
                    End Select


                ElseIf errorid = "missingexpressionafterkeyword" Then

                    Me.SyntaxEditorMain.SelectedView.ReplaceSelectedText(Nothing, " $condition -eq $true ")
                    Me.SyntaxEditorMain.SelectedView.Selection.Collapse()

                ElseIf errorid = "missingendparenthesisinifstatement" Then

                    Me.SyntaxEditorMain.SelectedView.ReplaceSelectedText(Nothing, " ($condition -eq $true)")
                    Me.SyntaxEditorMain.SelectedView.Selection.Collapse()


                ElseIf errorid = "missingstatementblockafterelse" Then

                    Me.SyntaxEditorMain.SelectedView.ReplaceSelectedText(Nothing, " {")
                    Me.SyntaxEditorMain.SelectedView.Selection.Collapse()

                ElseIf errorid = "incompleteherestring" Then

                    Dim ch As String = ""
                    ' Takes the two characters ending at the reported column. A column below 2
                    ' makes Substring throw, and the outer Catch then returns False before any
                    ' text has been changed.
                    ch = pr.ErrorRecord.InvocationInfo.Line.Substring(pr.ErrorRecord.InvocationInfo.OffsetInLine - 2, 2)
                    ' An opener found there is mirrored: @" closes with "@, and @' with '@.
                    If ch = "@""" OrElse ch = "@'" Then
                        If ch = "@""" Then
                            ch = """@"
                        Else
                            ch = "'@"
                        End If

                    Else

                        ' Otherwise the opener that appears first on the line decides, defaulting
                        ' to '@ when the line has no @".
                        Dim txt As String = pr.ErrorRecord.InvocationInfo.Line
                        Dim dbidx As Integer = txt.IndexOf("@""")
                        Dim slidx As Integer = txt.IndexOf("@'")
                        If dbidx = -1 Then
                            ch = "'@"
                        ElseIf slidx = -1 Then
                            ch = """@"
                        ElseIf dbidx < slidx Then
                            ch = """@"
                        Else
                            ch = "'@"
                        End If
                    End If

                    ' The closing marker goes on its own line after a blank line, and that blank
                    ' line is then indented.
                    Me.SyntaxEditorMain.SelectedView.InsertLineBreak()
                    Me.SyntaxEditorMain.SelectedView.InsertLineBreak()
                    Me.SyntaxEditorMain.SelectedView.ReplaceSelectedText(Nothing, ch)
                    Me.SyntaxEditorMain.SelectedView.Selection.Collapse()
                    Me.SyntaxEditorMain.SelectedView.GoToLine(Me.SyntaxEditorMain.Caret.DocumentPosition.Line - 2)
                    Me.SyntaxEditorMain.SelectedView.ReplaceSelectedText(Nothing, vbTab)
                    Me.SyntaxEditorMain.SelectedView.Selection.Collapse()

                ElseIf errorid = "missingnameafterfunctionkeyword" Then

                    ' Nothing is inserted when the error is on the first line. The default name
                    ' goes before the reported column when that column holds an opening
                    ' parenthesis, and after it otherwise.
                    If linenumber <> 0 Then
                        Dim currpos As Integer = Me.SyntaxEditorMain.Caret.Offset

                        Dim ch As String = Me.SyntaxEditorMain.Document.GetSubstring(Me.SyntaxEditorMain.Document.Lines(linenumber).StartOffset + pr.ErrorRecord.InvocationInfo.OffsetInLine - 1, 1)

                        If ch = "(" Then
                            Me.SyntaxEditorMain.Caret.Offset = Me.SyntaxEditorMain.Document.Lines(linenumber).StartOffset + pr.ErrorRecord.InvocationInfo.OffsetInLine - 1
                        Else
                            Me.SyntaxEditorMain.Caret.Offset = Me.SyntaxEditorMain.Document.Lines(linenumber).StartOffset + pr.ErrorRecord.InvocationInfo.OffsetInLine

                        End If

                        Me.SyntaxEditorMain.SelectedView.ReplaceSelectedText(Nothing, " MyFunction ")
                        Me.SyntaxEditorMain.SelectedView.Selection.Collapse()
                        ' " MyFunction " is 12 characters, so adding 12 keeps the caret on the
                        ' same text when the name went in before it; for example, caret 30 becomes
                        ' 42.
                        Me.SyntaxEditorMain.Caret.Offset = currpos + 12

                    End If


                ElseIf errorid = "missingendparenthesisinfunctionparameterlist" Then

                    ' As in the branch above, an error on the first line gets no insertion.
                    If linenumber <> 0 Then

                        Me.SyntaxEditorMain.SelectedView.ReplaceSelectedText(Nothing, ")")
                        Me.SyntaxEditorMain.SelectedView.Selection.Collapse()

                    End If

                ElseIf errorid = "incompleteswitchstatement" Then


                    ' Builds a switch with a comparison, two value cases and a default. After the
                    ' closing brace the caret is four lines below the first case line, which is
                    ' then given the tab the other cases start with.
                    Me.SyntaxEditorMain.SelectedView.ReplaceSelectedText(Nothing, " ($comparison) {")
                    Me.SyntaxEditorMain.SelectedView.Selection.Collapse()

                    Me.SyntaxEditorMain.SelectedView.InsertLineBreak()
                    Me.SyntaxEditorMain.SelectedView.InsertLineBreak()
                    Me.SyntaxEditorMain.SelectedView.ReplaceSelectedText(Nothing, """value1"" { }" & vbNewLine)
                    Me.SyntaxEditorMain.SelectedView.Selection.Collapse()
                    Me.SyntaxEditorMain.SelectedView.ReplaceSelectedText(Nothing, vbTab & """value2"" { }" & vbNewLine)
                    Me.SyntaxEditorMain.SelectedView.Selection.Collapse()
                    Me.SyntaxEditorMain.SelectedView.ReplaceSelectedText(Nothing, vbTab & "default { }" & vbNewLine)
                    Me.SyntaxEditorMain.SelectedView.Selection.Collapse()
                    Me.SyntaxEditorMain.SelectedView.ReplaceSelectedText(Nothing, "}" & vbNewLine)
                    Me.SyntaxEditorMain.SelectedView.Selection.Collapse()
                    Me.SyntaxEditorMain.SelectedView.GoToLine(Me.SyntaxEditorMain.Caret.DocumentPosition.Line - 4)
                    Me.SyntaxEditorMain.SelectedView.ReplaceSelectedText(Nothing, vbTab)
                    Me.SyntaxEditorMain.SelectedView.Selection.Collapse()
                Else
                    ' Unknown error ids leave the text untouched and return False.
                    Me.SyntaxEditorMain.ResumePainting()
                    Return False
                End If
                ' Parses the edited text again. The completion counts as failed only when the same
                ' id is reported at the same line and column.
                Dim reparseError As System.Management.Automation.RuntimeException = Parser.ParseCode2(Me.SyntaxEditorMain.Document.Text.TrimEnd)
                If reparseError IsNot Nothing AndAlso reparseError.ErrorRecord IsNot Nothing AndAlso reparseError.ErrorRecord.InvocationInfo IsNot Nothing AndAlso _
                   reparseError.ErrorRecord.FullyQualifiedErrorId = pr.ErrorRecord.FullyQualifiedErrorId AndAlso _
                   reparseError.ErrorRecord.InvocationInfo.ScriptLineNumber = pr.ErrorRecord.InvocationInfo.ScriptLineNumber AndAlso _
                   reparseError.ErrorRecord.InvocationInfo.OffsetInLine = pr.ErrorRecord.InvocationInfo.OffsetInLine Then
                    ' Steps back over each edit of the completion until the text is as before
                    ' it. If the document is empty afterwards, Redo restores the last edit.
                    Do While Me.SyntaxEditorMain.Document.Text <> original AndAlso Me.SyntaxEditorMain.Document.UndoRedo.Undo()
                    Loop
                    If Me.SyntaxEditorMain.Document.Text.Trim = "" Then Me.SyntaxEditorMain.Document.UndoRedo.Redo()
                    Me.SyntaxEditorMain.ResumePainting()
                    Return False
                End If
                ' True means the text was changed and the original error is no longer reported at
                ' that place.
                Me.SyntaxEditorMain.ResumePainting()
                Return True
            End If
        Catch ex As Exception
            ' Any exception resumes painting and falls through to return False; edits made before
            ' the failure stay in the document.
            Me.SyntaxEditorMain.ResumePainting()

        End Try
        endstm = ""
        Return False
    End Function



    ''' <summary>
    ''' Shift+Enter reformats the document. Ctrl+G sets e.Cancel and opens the go-to-line form, so
    ''' the key does not get the editor's own handling.
    ''' </summary>
    Private Sub SyntaxEditorMain_KeyTyped(ByVal sender As Object, ByVal e As ActiproSoftware.SyntaxEditor.KeyTypedEventArgs) Handles SyntaxEditorMain.KeyTyped
        If e.KeyData = (Keys.Shift + Keys.Enter) Then
            FormatDocument()

        ElseIf e.KeyData = (Keys.Control + Keys.G) Then
            e.Cancel = True
            Me.SyntaxEditorMain.ShowGoToLineForm(Me)
        End If
        ' Only the key code is compared, so Shift+Enter also gets here after formatting. Open
        ' IntelliPrompt popups are closed on Enter.
        If ((e.KeyData And Keys.KeyCode) = Keys.Enter) Then
            If Me.SyntaxEditorMain.IntelliPrompt.MemberList.Visible Then

                Me.SyntaxEditorMain.IntelliPrompt.MemberList.Abort()

            End If
            If Me.SyntaxEditorMain.IntelliPrompt.ParameterInfo.Visible Then
                Me.SyntaxEditorMain.IntelliPrompt.ParameterInfo.Hide()
            End If
        End If
        Return
    End Sub
#Region "Function ComboBoxEx1"


    Private Sub ComboBoxEx1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBoxEx1.Click
        ' FunctionList runs on each click, before the list drops down.
        FunctionList()

        Me.ComboBoxEx1.DroppedDown = True
    End Sub

    Private Sub ComboBoxEx1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBoxEx1.SelectedIndexChanged
        ' Only a change made while the combo has focus moves the caret, so selection changes made
        ' without that focus are ignored.
        If Me.ComboBoxEx1.Focused = False Then Exit Sub
        ' _fromcombo is set before the caret moves.
        _fromcombo = True
        ' The selected item's tag is accessed late-bound. Its StartOffset is used as a line index,
        ' and the caret goes to the start of that line.
        Me.SyntaxEditorMain.Caret.Offset = Me.SyntaxEditorMain.Document.Lines(Me.ComboBoxEx1.SelectedItem.tag.StartOffset).StartOffset
        Me.SyntaxEditorMain.Focus()
    End Sub

#End Region

    Private Sub BlockCommentToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BlockCommentToolStripMenuItem.Click
        AddComments()

    End Sub

    ''' <summary>
    ''' Exceptions from CommentLine are logged here and not passed on to the menu handler.
    ''' </summary>
    Private Sub AddComments()
        Try
            CommentLine()
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbNewLine & ex.Source & vbNewLine & ex.StackTrace)
        End Try
    End Sub


    Private Sub AutoformatToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AutoformatToolStripMenuItem.Click
        Me.FormatDocument()
    End Sub

    Private Sub CopyToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CopyToolStripMenuItem.Click
        Me.SyntaxEditorMain.SelectedView.CopyToClipboard()
    End Sub

    Private Sub DdToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AppendButtonMenu.Click
        ' Adds the selection to the clipboard's existing content instead of replacing it.
        Me.SyntaxEditorMain.SelectedView.CopyAndAppendToClipboard()
    End Sub

    Private Sub CutToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CutToolStripMenuItem.Click
        Me.SyntaxEditorMain.SelectedView.CutToClipboard()
    End Sub

    Private Sub InsertSnippetToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles InsertSnippetToolStripMenuItem.Click
        InsertSnippet()
    End Sub
End Class
