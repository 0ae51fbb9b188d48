' Rebuilds the editor's script-aware highlighting and strips comments from the edited script.
' FindVars walks every token once, collecting sub/function names, class names and declared
' variables, plus the sub/function signatures of files pulled in by include lines. It then
' rewrites the "SubNameObject" and variable pattern groups of the language's DefaultState. Caret,
' scroll position and collapsed outline nodes are saved with PreserveNodeStatus before that
' rewrite and restored with ResetNodeStatus after it. RemoveCommentsNow is separate: it rebuilds
' the selected text, or the whole document, without indent, outdent and comment tokens as one
' undoable edit.
Imports System.IO
Imports ActiproSoftware.SyntaxEditor
Imports PSP.GlobalVars

Partial Friend Class VBSEditorControl
    Inherits UserControlEditorBase

    Private Sub RemoveCommentsNow()
        Dim r As TextRange
        Dim st As TokenStream
        Dim sb As New System.Text.StringBuilder
        Dim curlevel As Integer = 0
        Dim newline As Boolean = True
        Dim t As TokenBase = Nothing

        ' Works on the selection if there is one, otherwise on the whole document.
        If (SyntaxEditorMain.SelectedView.SelectedText <> "") Then
            r = SyntaxEditorMain.SelectedView.Selection.TextRange
        Else
            r = New TextRange(0, SyntaxEditorMain.Document.Length)
        End If

        ' Moves the start back to the beginning of the token that contains it, so a partly
        ' selected token is rewritten whole; a selection starting at 10 inside a token spanning
        ' 7..14 starts at 7.
        r = New TextRange(SyntaxEditorMain.Document.GetTextStream(r.StartOffset).Token.StartOffset, r.EndOffset)
        st = SyntaxEditorMain.Document.GetTokenStream(SyntaxEditorMain.Document.GetTextStream(r.StartOffset).Token)

        ' Tokens are read in order and their text is copied into sb. The loop ends at the document
        ' end or at the first token reaching past the range.
        While True
            t = st.Read
            If t Is keytoken Then
                ' Records where keytoken falls in the rebuilt text; carriage returns are removed
                ' first, so each line break counts as one character.
                keytokenoffset = (sb.ToString.Replace(vbCr, "").Length)
            End If
            ' A token running past the range end is left out, and the range is cut back to that
            ' token's start so its text survives outside the replaced span.
            If (t.EndOffset > r.EndOffset) Then
                r = New TextRange(r.StartOffset, t.StartOffset)
                Exit While
            End If

            Select Case t.ID

                Case 18, 19, 20 ' indent, outdent, comment

                ' Line-break tokens are kept unless their key names an xml comment, so those
                ' comment lines collapse instead of leaving blank lines.
                Case 2  ' cr/lf
                    If (Not t.Key.ToLower.Contains("xmlcomment")) Then
                        sb.AppendLine()
                    End If
                Case Else
                    ' newline is cleared after the first kept token and never set again, so the
                    ' tab prefix is written at most once; curlevel stays 0 here, so it writes no
                    ' characters.
                    If (newline = True) Then
                        newline = False
                        sb.Append(ControlChars.Tab, curlevel)
                    End If
                    sb.Append(SyntaxEditorMain.Document.GetTokenText(t))
            End Select
            If (st.IsDocumentEnd = True) Then
                Exit While
            End If

        End While
        ' Replaces the whole scanned span in one undoable edit, so a single undo restores the
        ' comments.
        SyntaxEditorMain.Document.ReplaceText(DocumentModificationType.Insert, r, sb.ToString, DocumentModificationOptions.Undoable)

    End Sub



    ''' <summary>
    ''' Any remembered list name starting with "Class_" is forgotten before the full rescan.
    ''' </summary>
    Private Sub DoDocChange()
        If _oldlist.StartsWith("Class_") Then
            _oldlist = ""
        End If

        FindVars()

    End Sub

    ''' <summary>
    ''' Only rebuilds the lexical patterns when the scan flags a change, because rewriting them
    ''' forces re-lexing and case correction of the whole document. When includeVars is true,
    ''' variables also go into the working quick-tip copy.
    ''' </summary>
    Private Sub FindVars(Optional ByVal includeVars As Boolean = False)

        Dim inside As Boolean = False

        Dim globallist As New SortedList
        Dim classlist As New SortedList
        Dim headerfileinfo As New Generic.SortedList(Of String, Boolean)

        If inside Then Exit Sub
        inside = True

        Dim declaredvars As New SortedList

        Dim localpos As Integer
        Dim oldviewpos As Integer

        Dim e As TokenBase
        Dim currentGlobal As String = "(global)"
        Dim importGlobal As Boolean

        Dim subtokens As New SortedList

        Dim variablelist As New Generic.SortedList(Of String, Boolean)
        ' Case-insensitive, so Foo and foo count as one variable; only the first spelling seen
        ' reaches variablelist.
        Dim headerlist As New Generic.SortedList(Of String, Boolean)(StringComparer.CurrentCultureIgnoreCase)

        Dim globalvars As SortedList

        Dim vartempfound As Boolean = False
        Dim globtempfound As Boolean = False

        Dim tempstring As String = ""
        _includecurrent = New SortedList
        importGlobal = False

        ' Each scan starts from a fresh copy of the base quick-tip data, so AddKey calls with
        ' inCopy set never pile up in the base.
        _DataBaseQuickTipWork = _DataBaseQuickTip.Copy

        Dim isextended As Boolean = False


        For Each e In SyntaxEditorMain.Document.Tokens
            Select Case e.ID

                Case 12345

                    Dim linetext As String
                    Dim splitpos, splitposend As Integer

                    ' Takes the whole line holding the token's end and reads the first
                    ' double-quoted string on it as a file path.
                    linetext = SyntaxEditorMain.Document.Lines(SyntaxEditorMain.Document.Lines.IndexOf(e.EndOffset)).Text

                    splitpos = InStr(linetext, """")

                    If (splitpos > 0) Then
                        splitposend = InStr(splitpos + 1, linetext, """")
                        If (splitposend > 0) Then


                            ' InStr is 1-based and Substring 0-based, so this takes the text
                            ' between the quotes; for include "a.vbs" the quotes sit at 9 and 15,
                            ' giving Substring(9, 5) = "a.vbs", lowercased.
                            linetext = linetext.Substring(splitpos, splitposend - splitpos - 1).ToLower
                            importGlobal = True


                            ' A file named again on a later line is served from globallist and not
                            ' read twice within this scan.
                            If globallist.ContainsKey(linetext) Then
                                globalvars = globallist.Item(linetext)

                            ElseIf FileIO.FileSystem.FileExists(linetext) Then


                                Using ts As New StreamReader(linetext)
                                globalvars = New SortedList
                                Dim line As String

                                While ts.EndOfStream = False
                                    ' Only lines starting with sub or function count, with an
                                    ' optional leading private.
                                    line = ts.ReadLine.Trim
                                    If line.ToLower.StartsWith("private ") Then
                                        line = line.Substring(8).Trim
                                    End If
                                    If (line.ToLower.StartsWith("sub ") Or line.ToLower.StartsWith("function ")) Then
                                        Dim name As String = GetWord(line)
                                        If name <> "" Then
                                            While (True)
                                                ' Each pass drops a trailing ' comment, turns tabs
                                                ' into spaces and, if the line ends with " _" or
                                                ' ",_", appends the next file line, until no
                                                ' continuation is left or the file ends.
                                                Dim pos As Integer = InStr(line, "'")
                                                If pos > 0 Then
                                                    line = line.Substring(0, pos - 1).Trim()
                                                End If
                                                line = Replace(line, vbTab, " ")
                                                If line.EndsWith(" _") Then
                                                    line = Replace(line, " _", " ")
                                                    line += Replace(ts.ReadLine, vbTab, " ").Trim
                                                ElseIf line.EndsWith(",_") = True Then
                                                    line = Replace(line, ",_", ",")
                                                    line += Replace(ts.ReadLine, vbTab, " ").Trim
                                                Else
                                                    Exit While
                                                End If
                                                If ts.EndOfStream = True Then
                                                    Exit While
                                                End If
                                            End While


                                            ' The first signature read for a name wins; later
                                            ' duplicates in the same file are ignored.
                                            If Not globalvars.ContainsKey(name) Then
                                                globalvars.Add(name, line)
                                            End If
                                            vartempfound = True
                                        End If
                                    End If

                                End While
                                ts.Close()
                                End Using
                                globallist.Add(linetext, globalvars)
                            Else

                                globalvars = New SortedList
                            End If


                            Dim findk As String
                            For Each findk In globalvars.Keys
                                ' A file's own Include sub is not highlighted or listed. Every
                                ' other name is highlighted, and _includecurrent stores its
                                ' signature, a tab and the file path under the lowercased name.
                                If findk.ToLower.Trim <> "include" Then
                                    If subtokens.ContainsKey(findk) = False Then

                                        subtokens.Add(findk, True)

                                    End If
                                    If Not _includecurrent.ContainsKey(findk.ToLower) Then
                                        _includecurrent.Add(findk.ToLower, globalvars.Item(findk) & vbTab & linetext)
                                    End If
                                End If
                            Next

                        End If
                    End If
                Case 50890
                    isextended = True

                ' Resets the owner name but not tempstring, so a sub seen afterwards is still
                ' treated as inside a class until a 753002 token clears it.
                Case 21, 23
                    currentGlobal = "(global)"
                Case 753002
                    currentGlobal = "(global)"
                    tempstring = ""
                Case 10000

                    currentGlobal = SyntaxEditorMain.Document.GetTokenText(e)
                    ' Sub names are recorded, with their start offset, only outside classes
                    ' (tempstring empty); class members are not added.
                    If tempstring = "" Then
                        If subtokens.ContainsKey(currentGlobal) = False Then
                            subtokens.Add(currentGlobal, e.StartOffset)
                            If vartempfound = False Then
                                vartempfound = Not classlist.ContainsKey(currentGlobal)
                            End If
                        End If
                    End If

                Case 753007
                    tempstring = SyntaxEditorMain.Document.GetTokenText(e)
                    ' Classes are stored under "Class " plus the name, so a class and a sub with
                    ' the same name stay distinct keys.
                    currentGlobal = "Class " & tempstring
                    If Not subtokens.ContainsKey(currentGlobal) Then
                        subtokens.Add(currentGlobal, e.StartOffset)
                        If vartempfound = False Then
                            vartempfound = Not classlist.ContainsKey(currentGlobal)
                        End If
                    End If

                Case 8000
                    Dim listvalues As New PSP.Components.EditorVBS.cInternalClasses.cListInfo
                    Dim vartext As String = SyntaxEditorMain.Document.GetTokenText(e)
                    listvalues.TokenText = vartext
                    listvalues.VarValue = ""
                    listvalues.Add(currentGlobal)

                    If Not declaredvars.Contains(vartext.ToLower) Then

                        If includeVars Then
                            ' Type codes come from the token key: 3 for const, 4 for object, 5 for
                            ' argument (with the owning sub or class as help text), and 2
                            ' otherwise.
                            Select Case e.Key.ToLower

                                Case "variableassignmentconst"
                                    AddKey(vartext, 3, True)
                                Case "identifiertoken"
                                    AddKey(vartext, 2, True)
                                Case "variableassignmentobject"
                                    AddKey(vartext, 4, True)
                                Case "variableassignmentarg"
                                    AddKey(vartext, 5, True, currentGlobal)
                                Case Else
                                    AddKey(vartext, 2, True)

                            End Select
                        End If
                    End If


                    If Not isextended Or True Then

                        Select Case e.Key
                            Case "VariableAssignmentDim", "VariableAssignmentPublic", "VariableAssignmentPrivate", "VariableAssignmentRedim", "VariableAssignmentConst", "VariableAssignmentGeneral", "VariableAssignmentObject", "VariableAssignmentArg", "VariableAssignmentForeach", "VariableAssignmentForEachIn", "VariableAssignmentArray", "VariableAssignmentWith", "VariableAssignmentDeclare"


                                vartext = SyntaxEditorMain.Document.GetTokenText(e)
                                ' The check against headerlist keeps variablelist free of
                                ' duplicate keys, which would make its Add throw.
                                If Not headerlist.ContainsKey(vartext) Then
                                    variablelist.Add(vartext, True)
                                    headerlist.Add(vartext, True)

                                    If Not globtempfound Then
                                        globtempfound = Not headerfileinfo.ContainsKey(vartext)
                                    End If

                                End If
                            Case "VariableIndirect"

                        End Select

                    End If

            End Select

        Next

        If subtokens.Count <> 0 Then
        End If

        Dim lexicalGroups As ActiproSoftware.SyntaxEditor.Addons.Dynamic.LexicalPatternGroupCollection

        Dim l As ActiproSoftware.SyntaxEditor.SyntaxLanguage = SyntaxEditorMain.Document.Language

        ' Besides a name found earlier, a different number of collected names from classlist also
        ' counts as a change.
        If Not vartempfound Then
            vartempfound = Not (subtokens.Count = classlist.Count)
        End If
        If Not globtempfound Then
            globtempfound = Not (variablelist.Count = headerfileinfo.Count)
        End If

        If ((vartempfound) Or (globtempfound)) Then

            ' Caret, first visible line and collapsed outline nodes are saved first, because
            ' re-lexing the whole document can move or reset them.
            localpos = SyntaxEditorMain.Caret.Offset
            oldviewpos = SyntaxEditorMain.SelectedView.FirstVisibleDisplayLineIndex

            PreserveNodeStatus()

            SyntaxEditorMain.SuspendPainting()
            ' IsUpdating batches the pattern changes so the language is not rebuilt after each
            ' Add.
            l.IsUpdating = True

            If (vartempfound) Then

                CType(l.LexicalStates("DefaultState"), ActiproSoftware.SyntaxEditor.Addons.Dynamic.DynamicLexicalState).LexicalPatternGroups("SubNameObject").Clear()

                If subtokens.Count = 0 Then
                    ' With no names collected the group still gets one fixed pattern, so it never
                    ' ends up with no patterns.
                    CType(l.LexicalStates("DefaultState"), ActiproSoftware.SyntaxEditor.Addons.Dynamic.DynamicLexicalState).LexicalPatternGroups("SubNameObject").Add(New ActiproSoftware.SyntaxEditor.Addons.Dynamic.LexicalPattern("äöüÄÖÜ"))
                Else
                    For Each element As String In subtokens.Keys
                        If element.ToLower = "include" Then
                            ' If the script itself defines a sub named include, the helper sub is
                            ' not appended later.
                            importGlobal = False
                        End If
                        CType(l.LexicalStates("DefaultState"), ActiproSoftware.SyntaxEditor.Addons.Dynamic.DynamicLexicalState).LexicalPatternGroups("SubNameObject").Add(New ActiproSoftware.SyntaxEditor.Addons.Dynamic.LexicalPattern(element))
                    Next

                End If
            Else
                ' The helper sub is only appended after a pass where sub names were refreshed.
                importGlobal = False

            End If

            If (globtempfound) Then
                lexicalGroups = CType(l.LexicalStates("DefaultState"), ActiproSoftware.SyntaxEditor.Addons.Dynamic.DynamicLexicalState).LexicalPatternGroups

                With lexicalGroups
                    ' The same seven variable groups are always cleared and refilled together, so
                    ' each group carries an identical name list.
                    .Item("VariableAssignmentArray").Clear()
                    .Item("VariableAssignmentForEachIn").Clear()
                    .Item("VariableAssignmentObject").Clear()
                    .Item("VariableAssignmentWith").Clear()
                    .Item("VariableAssignmentGeneral").Clear()
                    .Item("VariableAssignmentForeach").Clear()
                    .Item("VariableIndirect").Clear()

                End With


                If variablelist.Count = 0 Then

                    With lexicalGroups
                        .Item("VariableAssignmentArray").Add(New ActiproSoftware.SyntaxEditor.Addons.Dynamic.LexicalPattern("äöüÄÖÜ"))
                        .Item("VariableAssignmentForEachIn").Add(New ActiproSoftware.SyntaxEditor.Addons.Dynamic.LexicalPattern("äöüÄÖÜ"))
                        .Item("VariableAssignmentObject").Add(New ActiproSoftware.SyntaxEditor.Addons.Dynamic.LexicalPattern("äöüÄÖÜ"))
                        .Item("VariableAssignmentWith").Add(New ActiproSoftware.SyntaxEditor.Addons.Dynamic.LexicalPattern("äöüÄÖÜ"))
                        .Item("VariableAssignmentGeneral").Add(New ActiproSoftware.SyntaxEditor.Addons.Dynamic.LexicalPattern("äöüÄÖÜ"))
                        .Item("VariableAssignmentForeach").Add(New ActiproSoftware.SyntaxEditor.Addons.Dynamic.LexicalPattern("äöüÄÖÜ"))
                        .Item("VariableIndirect").Add(New ActiproSoftware.SyntaxEditor.Addons.Dynamic.LexicalPattern("äöüÄÖÜ"))

                    End With

                Else

                    With lexicalGroups
                        For Each final As String In variablelist.Keys

                            .Item("VariableAssignmentArray").Add(New ActiproSoftware.SyntaxEditor.Addons.Dynamic.LexicalPattern(final))
                            .Item("VariableAssignmentForEachIn").Add(New ActiproSoftware.SyntaxEditor.Addons.Dynamic.LexicalPattern(final))
                            .Item("VariableAssignmentObject").Add(New ActiproSoftware.SyntaxEditor.Addons.Dynamic.LexicalPattern(final))
                            .Item("VariableAssignmentWith").Add(New ActiproSoftware.SyntaxEditor.Addons.Dynamic.LexicalPattern(final))
                            .Item("VariableAssignmentGeneral").Add(New ActiproSoftware.SyntaxEditor.Addons.Dynamic.LexicalPattern(final))
                            .Item("VariableAssignmentForeach").Add(New ActiproSoftware.SyntaxEditor.Addons.Dynamic.LexicalPattern(final))
                            .Item("VariableIndirect").Add(New ActiproSoftware.SyntaxEditor.Addons.Dynamic.LexicalPattern(final))
                        Next
                    End With


                End If


            End If

            l.IsUpdating = False

            ' Case correction runs over every line so names take the spelling of the new patterns.
            SyntaxEditorMain.Document.CaseCorrectText(0, SyntaxEditorMain.Document.Lines.Count - 1)
            ResetNodeStatus()

            SyntaxEditorMain.Caret.Offset = localpos
            SyntaxEditorMain.SelectedView.FirstVisibleDisplayLineIndex = oldviewpos
            SyntaxEditorMain.ResumePainting()

            ' These lists are locals created on each call, so these assignments do not carry over
            ' to the next scan.
            classlist = subtokens
            headerfileinfo = variablelist

            subtokens = Nothing
            variablelist = Nothing
            SyntaxEditorMain.Refresh()
        Else
            importGlobal = False

        End If

        l = Nothing
        ' Resets the update flag again so the language is not left in update mode whichever branch
        ' ran.
        SyntaxEditorMain.Document.Language.IsUpdating = False

        inside = False
        If importGlobal Then
            ' The text comparison is case-insensitive, so any "sub include" anywhere in the
            ' document, even in a comment, stops the helper from being added.
            If InStr(SyntaxEditorMain.Document.Text, "Sub Include", CompareMethod.Text) = 0 Then
                Dim lineof = SyntaxEditorMain.Document.Lines.Count
                ' In the template "|" becomes a line break and "+" a tab, so the helper sub begins
                ' after five line breaks and each body line is indented once.
                Dim transcode = Replace(Replace("|||||Sub Include(byval filename)|+Dim objfs, objshell, olddir, folder|+Set objfs = CreateObject(""Scripting.FileSystemObject"")|+Set objshell = CreateObject(""WScript.Shell"")|+filename = objshell.ExpandEnvironmentStrings(filename)|+olddir = objshell.CurrentDirectory|+folder = objfs.GetParentFolderName(WScript.ScriptFullName)|+objshell.CurrentDirectory = folder|+filename = objfs.GetAbsolutePathName(filename)|+objshell.CurrentDirectory = olddir|+Set objFile = objfs.OpenTextFile(filename)|+strCode = objFile.ReadAll|+objFile.Close|+ExecuteGlobal(strCode)|End Sub|||", "|", vbNewLine), "+", vbTab)

                SyntaxEditorMain.Document.AppendText(transcode)

                ' Counting from the old line count past the five leading breaks, lineof + 6 lies
                ' inside the appended sub's body, so the lookup finds the node enclosing the new
                ' sub, whose expansion is then toggled.
                Dim substartpos = SyntaxEditorMain.Document.Lines.Item(lineof + 6).StartOffset
                Dim subnode = SyntaxEditorMain.Document.Outlining.RootNode.FindNodeRecursive(substartpos)
                If subnode IsNot Nothing Then
                    subnode.ToggleExpansion()
                End If
            End If

        End If

    End Sub

    ''' <summary>
    ''' With inCopy the row, including its help text, goes into the working copy; without it the
    ''' base data gets a row with no help. On Error Resume Next makes a missing table or column fail
    ''' silently.
    ''' </summary>
    Private Sub AddKey(ByVal name As String, ByVal type As Integer, Optional ByVal inCopy As Boolean = False, Optional ByVal helptext As String = "")
        On Error Resume Next
        Dim row As DataRow
        If inCopy = True Then
            row = _DataBaseQuickTipWork.Tables("Keyword").NewRow()
        Else
            row = _DataBaseQuickTip.Tables("Keyword").NewRow()
        End If
        row("Name") = name
        row("Type") = type
        If inCopy Then
            row("Help") = helptext
            _DataBaseQuickTipWork.Tables("Keyword").Rows.Add(row)

        Else
            _DataBaseQuickTip.Tables("Keyword").Rows.Add(row)
        End If


    End Sub

    ''' <summary>
    ''' Returns the word after the first space, cut at the first "(": "Function Foo(a, b)" gives
    ''' "Foo", "Sub Main" gives "Main", and a line with no space gives "".
    ''' </summary>
    Private Function GetWord(ByVal str As String)
        On Error Resume Next
        If (str.Trim.ToLower.StartsWith("private ")) Then
            str = str.Substring(8).Trim
        End If
        Dim pos As Integer = 0
        pos = InStr(str, " ")

        If pos = 0 Then Return ""
        str = str.Substring(pos).Trim

        pos = InStr(str, "(")
        If pos = 0 Then
            Return str
        End If
        Return str.Substring(0, pos - 1)

    End Function

    Private Sub PreserveNodeStatus()
        On Error Resume Next

        ' Outline nodes are keyed by lowercased text, so nodes with the same text share one entry.
        _nodeStatus.Clear()
        Dim n As OutliningNode
        ' Records which nodes directly under the root are collapsed, so ResetNodeStatus can
        ' collapse them again after re-lexing.
        For Each n In SyntaxEditorMain.Document.Outlining.RootNode
            If n.Expanded = False Then
                If Not _nodeStatus.ContainsKey(n.Text.ToLower) Then
                    _nodeStatus.Add(n.Text.ToLower, True)
                End If
                On Error GoTo 0
            End If
        Next


    End Sub
    Private Sub ResetNodeStatus()
        On Error Resume Next
        Dim n As OutliningNode
        For Each n In SyntaxEditorMain.Document.Outlining.RootNode
            ' Every node whose lowercased text was recorded is collapsed again, including a
            ' different node that now has the same text.
            If _nodeStatus.ContainsKey(n.Text.ToLower) Then
                n.Expanded = False
            End If
        Next
        ' Clearing afterwards means each restore uses only the state saved by the matching
        ' PreserveNodeStatus call.
        _nodeStatus.Clear()

    End Sub

End Class
