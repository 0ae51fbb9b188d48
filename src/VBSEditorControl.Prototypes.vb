' Provides the script editor's code-assistance helpers plus its glue to the host application and
' debugger. PrototypeMemberInternal and findargument walk the SyntaxEditor token stream to
' describe a user-written routine or to locate the call and argument around the caret.
' HandleShortcut completes or lists keywords from the work keyword table that InitTables builds.
' The remaining members answer the run-time host: document text and lines, dirty state, breakpoint
' and step checks, status text and error balloons. WriteStatus and ShowErrTooltip marshal onto the
' UI thread before touching controls.
Imports System
Imports System.Data
Imports System.Reflection
Imports System.ComponentModel
Imports System.IO

Imports ICSharpCode.SharpZipLib.Zip

Imports ActiproSoftware.SyntaxEditor
Imports ActiproSoftware.ComponentModel
Imports ActiproSoftware.ProductSuite.Localization
Imports ActiproSoftware.UIStudio

Imports DevComponents.Editors
Imports DevComponents.Editors.IntegerInput
Imports DevComponents.DotNetBar

Imports ActiproSoftware.SyntaxEditor.Addons.DotNet
Imports ActiproSoftware.SyntaxEditor.Addons.Web

Imports System.Management.Automation

Imports PSP.Components.EditorVBS


Partial Class VBSEditorControl
    Inherits UserControlEditorBase


    ''' <summary>
    ''' Reads the tokens starting at offset and packs one prototype record into a new DataSet. The
    ''' record gets the entry name, its arguments, an argument count and a fixed help text. It
    ''' returns Nothing whenever the scan meets a token ID it does not list. The result is built
    ''' only when the scan ends on ID 41, or on an ID 9000 token that no ID 35 token came before.
    ''' </summary>
    Public Function PrototypeMemberInternal(ByVal offset As Long) As DataSet
        On Error Resume Next

        Dim oTable As DataTable = Nothing

        Dim oInfo As cTypeLibInfo = New cTypeLibInfo
        ' The stream is positioned at the token containing offset, so the first Read yields the
        ' routine's name token.
        Dim oTokenStream As TokenStream = SyntaxEditorMain.Document.GetTokenStream(SyntaxEditorMain.Document.Tokens.IndexOf(offset))
        Dim lasttoken As TokenBase = oTokenStream.Read

        ' The same oTable goes to CreateNewDatabase and later to PackXML, so the record is written
        ' into the table of the returned DataSet.
        Dim oDataSet As DataSet = _typelibgenerator.CreateNewDatabase(oTable)

        With oInfo
            If lasttoken.Key = "SubNameObject" Then
                .FuncType = 0
                .ReturnVarType = 24
            Else
                .FuncType = 1
                .ReturnVarType = 12
            End If

            .Entry = SyntaxEditorMain.Document.GetTokenText(lasttoken)

            Dim string_found As Boolean = False
            Dim declare_found As Boolean = False
            Dim in_argblock As Boolean = True
            ' Trace: tokens 40, 8020 "a", 34, 8020 "b", 41 give two arguments, a and b, each with
            ' isByVal False because 40 and 34 set in_argblock. For 40, 27, 8000 "x", 41, the 27
            ' clears in_argblock, so x gets isByVal True.
            While True
                lasttoken = oTokenStream.Read
                Select Case lasttoken.ID
                    Case 9000
                        ' An ID 35 token lets the scan step over exactly one following 9000 token;
                        ' a second 9000 ends the loop.
                        If string_found = True Then
                            string_found = False
                        Else
                            Exit While
                        End If
                    Case 35
                        string_found = True
                    Case 40
                        declare_found = True
                        in_argblock = True
                    Case 30
                    Case 41
                        Exit While
                    Case 8020, 8000
                        ' A name is recorded only right after a 40 or 34 token; declare_found is
                        ' reset so further names before the next 40/34 are ignored.
                        If declare_found Then
                            Dim oArgInfo As New cTypeLibArgInfo
                            oArgInfo.Name = SyntaxEditorMain.Document.GetTokenText(lasttoken)
                            oArgInfo.VarType = 12
                            oArgInfo.isByVal = Not in_argblock
                            .Arguments.Add(oArgInfo)
                            oArgInfo = Nothing
                            declare_found = False
                        End If
                    Case 34
                        declare_found = True
                        in_argblock = True
                    Case 27
                        in_argblock = False
                    Case 25
                        in_argblock = True
                    Case 24
                        Return Nothing
                    Case Else
                        Return Nothing
                End Select

            End While
            ' ArgCount is copied only after the loop, so it always equals the number of names
            ' collected.
            .ArgCount = .Arguments.Count
            .Help = "Eigene Funktion"
        End With
        _typelibgenerator.PackXML(oTable, oInfo)
        Return oDataSet

    End Function

    ''' <summary>
    ''' Walks backward from token to find the method token a caret position belongs to and the
    ''' 1-based argument position, and decides whether a member list fits. list_mode keeps the first
    ''' rule that matched. Values 1 to 6 and 99 come from the backward walk, 999 from a string token
    ''' after an ID 30, and 1000 from sitting on a bare quote. At the end only values 0 to 98 keep
    ''' isMemberlist True. On Error Resume Next means a failing peek or read skips its statement
    ''' instead of throwing.
    ''' </summary>
    Function findargument(ByVal token As TokenBase) As cArgInfo
        On Error Resume Next

        Dim startToken As TokenBase = token
        Dim arg_i As Long = 0
        Dim argfounddirect As Boolean = False

        Dim tokenstream As TokenStream = SyntaxEditorMain.Document.GetTokenStream(SyntaxEditorMain.Document.Tokens.IndexOf(token.StartOffset))
        Dim prevtoken As TokenBase = tokenstream.PeekReverse
        Dim kklammer As Long = 0
        Dim funcfound As Boolean = False
        Dim infunc_start As Boolean = False

        Dim ispoint As Boolean = False

        Dim ignorebracketregion As Boolean = False
        Dim lastNonOperatorWasWhitespace As Boolean = False

        Dim argtxt As String

        Dim start_string As Boolean = False

        Dim list_mode As Integer = -1

        Dim argInfo As cArgInfo

        Select Case token.ID
            ' When the start token is one of these IDs and the token before it is not in the inner
            ' list, the start moves one token back. On an empty line it moves forward instead.
            ' Both branches of the caret test read backward the same way.
            Case 9000, 32, -1, 34, 30
                Select Case tokenstream.PeekReverse.ID
                    Case 30, 9000, 32, 34, 31, 40, 41
                    Case Else
                        If isEmptyLine(token) = False Then
                            If token.ID = 30 Then
                                If SyntaxEditorMain.Caret.Offset = token.StartOffset Then
                                    token = tokenstream.ReadReverse
                                Else
                                    token = tokenstream.ReadReverse
                                End If
                            Else
                                token = tokenstream.ReadReverse
                            End If

                        Else
                            token = tokenstream.Read
                        End If
                End Select
        End Select

        argInfo = New cArgInfo
        argInfo.MethodToken = token
        argInfo.ArgumentToken = token
        argInfo.ArgPosition = 0
        argInfo.Offset = 0

        ' After a "case" keyword the caret counts as argument 1 of that keyword, with startToken
        ' as the argument.
        If token.ID = 8010 Then
            If SyntaxEditorMain.Document.GetTokenText(token).ToLower = "case" Then
                list_mode = 1
                argInfo.ArgumentToken = startToken
                argInfo.ArgPosition = 1
                argInfo.Offset = 0
                arg_i = arg_i + 1
            End If
        End If

        Dim stringcompleted As Boolean = False
        argtxt = SyntaxEditorMain.Document.GetTokenText(token)

        ' Inside a string, the stream first runs forward to a 100020 or 9000 token. It then walks
        ' back to the opening 100019 token, adding token lengths into Offset. If the string is
        ' unterminated, Offset is recomputed from the caret; for example, an argument token ending
        ' at 10 with the caret at 15 gives Offset 4.
        If token.LexicalState.Key = "StringState" Then
            If ((token.ID = 100020) And (argtxt = Chr(34))) = False Then

                Do Until (tokenstream.IsDocumentEnd Or (token.ID = 100020) Or (token.ID = 9000))
                    token = tokenstream.Read
                Loop
                stringcompleted = (SyntaxEditorMain.Document.GetTokenText(token) = Chr(34))
                argInfo.Offset = 0
                If token.ID <> 100019 Then
                    While True
                        token = tokenstream.ReadReverse

                        Select Case token.ID
                            Case 100019
                                argInfo.Offset += token.Length
                                argInfo.ArgumentToken = token
                                Exit While
                            Case 9000
                                Exit While
                            Case 100020
                                If argtxt = Chr(34) Then
                                    argInfo.Offset += token.Length
                                End If
                            Case Else
                                argInfo.Offset += token.Length
                        End Select
                        If tokenstream.Position < 1 Then
                            Exit While
                        End If
                    End While
                    If stringcompleted = False Then
                        argInfo.Offset = SyntaxEditorMain.Caret.Offset - argInfo.ArgumentToken.EndOffset - 1
                    End If
                    argInfo.isMemberlist = True
                    list_mode = 1
                End If
            Else
                argInfo.isMemberlist = False
                argInfo.Offset = 0
                argfounddirect = True
                list_mode = 1000
            End If
        End If

        ' This flag starts True unless the token just before the start is ID 40 or 30. The flag
        ' decides whether the next plain token is taken as the method or as an argument value.
        If tokenstream.Position > 0 Then
            Select Case tokenstream.PeekReverse.ID
                Case 40, 30
                    lastNonOperatorWasWhitespace = False
                Case Else
                    lastNonOperatorWasWhitespace = True
            End Select
        End If


        Dim isStatementBlock As Boolean = False

        ' kklammer counts depth while reading backward: 41 lowers it and 40 raises it, so a
        ' complete nested group ends back at its starting depth. Only ID 34 tokens seen at depth 0
        ' advance arg_i.
        Do While tokenstream.Position <> 0
            token = tokenstream.ReadReverse
            Select Case token.ID
                Case 31
                    isStatementBlock = True

                    If kklammer = 0 Then
                        lastNonOperatorWasWhitespace = False
                        argInfo.isAssignment = True
                        If arg_i = 0 Then
                            'direkt davor 
                            If argfounddirect = False Then
                                argInfo.isMemberlist = True
                                If list_mode = -1 Then
                                    list_mode = 2
                                End If
                            End If
                        End If
                    End If
                Case 41
                    If start_string = True Then
                        Exit Do
                    End If
                    ' A 41 met first, at depth 0 with no argument counted and no other token yet,
                    ' marks the caret as sitting after a closed bracket group. A result with
                    ' ArgPosition 1 is then discarded at the end.
                    If kklammer = 0 And arg_i = 0 And isStatementBlock = False Then
                        ignorebracketregion = True
                    End If
                    kklammer = kklammer - 1

                Case 40
                    isStatementBlock = True

                    If start_string = True Then
                        Exit Do
                    End If
                    If kklammer = 0 Then
                        infunc_start = False
                        If list_mode = -1 Then
                            list_mode = 3
                        End If
                    End If
                    kklammer = kklammer + 1
                Case 34
                    isStatementBlock = True

                    If start_string = True Then
                        Exit Do
                    End If
                    ispoint = False

                    If kklammer = 0 Then
                        If list_mode = -1 Then
                            list_mode = 4
                        End If
                        If arg_i = 0 And argInfo.ArgPosition = 0 Then

                            'direkt davor 
                            argInfo.isMemberlist = True
                        End If

                        arg_i = arg_i + 1


                        lastNonOperatorWasWhitespace = True
                        argfounddirect = True
                    Else
                        funcfound = True
                    End If

                ' A second 9000 token while start_string is still set ends the walk; a 35 token in
                ' between clears the flag and lets it continue.
                Case 9000
                    If start_string = True Then
                        Exit Do
                    End If
                    start_string = True

                Case 12000, 120001
                Case 35
                    If start_string = True Then
                        start_string = False
                    End If
                Case 30
                    infunc_start = True

                Case 32
                    isStatementBlock = True

                    If arg_i = 0 And argfounddirect = False Then
                        argInfo.isMemberlist = True
                    End If

                    If kklammer = 0 Then

                        If list_mode = -1 Then
                            list_mode = 5
                        End If
                        lastNonOperatorWasWhitespace = True
                        argfounddirect = True
                    End If


                Case 100020, 100022
                    isStatementBlock = True

                    If kklammer = 0 Then
                        lastNonOperatorWasWhitespace = True
                        argfounddirect = True
                        If infunc_start = True And list_mode = -1 Then
                            list_mode = 999
                        End If
                    End If
                Case Else

                    isStatementBlock = True

                    If start_string = True Then
                        Exit Do
                    End If

                    ' Trace reading backward 34, plain token, 40, plain token: the 34 sets arg_i
                    ' to 1 and raises the flag, the first plain token only clears the flag, and
                    ' the 40 sets list_mode 3. The last plain token then becomes MethodToken with
                    ' ArgPosition 2.
                    If kklammer >= 0 Then
                        If lastNonOperatorWasWhitespace = False Then

                            If list_mode = -1 Then
                                list_mode = 6
                            End If

                            If (ispoint = False) Or (infunc_start = False) Then
                                If arg_i = 0 And argfounddirect = False Then
                                    argInfo.isMemberlist = True
                                Else
                                    If ((prevtoken.ID = 30) Or (argInfo.ArgumentToken.ID = 30)) And list_mode = 6 Then
                                        list_mode = 99
                                    End If
                                End If

                                argInfo.MethodToken = token
                                argInfo.ArgPosition = arg_i + 1
                                ' Without an earlier ID 30 token the first qualifying token ends
                                ' the search. Otherwise ispoint blocks further matches until the
                                ' next 34 token clears it.
                                If infunc_start = False Then
                                    Exit Do
                                End If
                                ispoint = True

                            End If
                        Else
                            argfounddirect = True
                            lastNonOperatorWasWhitespace = False
                        End If

                    End If
            End Select
        Loop

        ' This overwrites every isMemberlist value set during the walk, so list_mode alone decides
        ' the final answer.
        argInfo.isMemberlist = (list_mode > -1) And (list_mode < 99)

        If argInfo.ArgPosition = 1 And ignorebracketregion = True Then
            argInfo = Nothing
        End If

        Return argInfo
    End Function


    ''' <summary>
    ''' Reads forward from token, skipping ID 30 tokens, and reports True when a 9000 or -1 token, a
    ''' missing token or the document end comes first. It reports False on any other token.
    ''' </summary>
    Function isEmptyLine(ByVal token As TokenBase) As Boolean
        On Error Resume Next

        Dim tokenstream As TokenStream = SyntaxEditorMain.Document.GetTokenStream(token)
        Do Until tokenstream.IsDocumentEnd
            token = tokenstream.Read
            If token Is Nothing Then
                Return True
            End If
            Select Case token.ID
                Case 9000, -1
                    Return True
                Case 30
                Case Else
                    Return False
            End Select
        Loop
        Return True
    End Function

    ''' <summary>
    ''' Reads backward from token. Any of the IDs 20 to 23 or 100011 returns -1. On a 100010 token
    ''' it reads forward past 30 and 100010 tokens and returns the end offset of the first other
    ''' token, or -1 at a 9000 token. Reaching the stream start without a match falls out of the
    ''' function, which returns the Integer default 0.
    ''' </summary>
    Function HandleCaseCmd(ByRef token As TokenBase) As Integer
        On Error Resume Next

        Dim rettoken As TokenBase

        Dim tokenstream As TokenStream = SyntaxEditorMain.Document.GetTokenStream(token)
        While tokenstream.Position >= 1
            rettoken = tokenstream.ReadReverse
            Select Case rettoken.ID
                Case 22, 23, 20, 21, 100011
                    Return -1
                Case 100010
                    Do Until tokenstream.IsDocumentEnd

                        rettoken = tokenstream.Read
                        Select Case rettoken.ID
                            Case 30, 100010
                            Case 9000
                                Return -1
                            Case Else
                                Return rettoken.EndOffset
                        End Select
                    Loop
                    Return rettoken.EndOffset

            End Select
        End While


    End Function


    ''' <summary>
    ''' Returns 1 when it replaced the word before the caret or filled the member list, and 0
    ''' otherwise. The loop stops at stream position 1, so the document's first token is never
    ''' examined.
    ''' </summary>
    Private Function HandleShortcut() As Integer
        On Error Resume Next

        If _memberlist.Visible = True Then
            Return 0
        End If

        Dim longtext As String
        Dim token As TokenBase = SyntaxEditorMain.SelectedView.GetCurrentToken
        Dim tokenstream As TokenStream = SyntaxEditorMain.Document.GetTokenStream(token)
        While tokenstream.Position > 1
            token = tokenstream.ReadReverse()
            Select Case token.ID
                Case 30, -1

                Case 9000
                    Return 0
                Case Else
                    Dim ID As Object
                    ' Resetting the error handler here makes Err.Number reflect only the peek, so
                    ' a failed peek skips the dot test rather than using a stale ID.
                    On Error Resume Next
                    ID = tokenstream.PeekReverse.ID
                    If Err.Number = 0 Then
                        If ID = mGlobals.tokenIDVBS.PunctuationTokenDot Then Return 0
                    End If
                    On Error GoTo 0

                    Dim text As String = SyntaxEditorMain.Document.GetTokenText(token)
                    Dim lang As String = token.Language.Key.ToLower

                    If lang.StartsWith("vbscript") Then lang = "vbscript"
                    If lang.StartsWith("jscript") Then lang = "jscript"

                    FindVars(True)

                    ' Prefix match on the work table: single quotes are doubled for the filter
                    ' syntax, so text it's becomes name like 'it''s*'.
                    Dim foundrows() As DataRow = _DataBaseQuickTipWork.Tables("keyword").Select("name like '" & Replace(text, "'", "''") & "*'")

                    ' A single match that differs from the typed text, ignoring case, replaces the
                    ' token. A single match equal to the text falls through and returns 0.
                    If foundrows.Length = 1 Then
                        longtext = foundrows(0).Item("Name")
                        If longtext.ToLower <> text.ToLower Then
                            SyntaxEditorMain.Document.ReplaceText(CType(3, ActiproSoftware.SyntaxEditor.DocumentModificationType), New ActiproSoftware.SyntaxEditor.TextRange(token.StartOffset, token.EndOffset), longtext)
                            Return 1
                        End If
                    End If
                    ' Two to 99 matches fill the list; 100 or more return 0 with no list. The type
                    ' column picks the image index and description for each row, and rows of other
                    ' types are skipped.
                    If foundrows.Length > 1 And foundrows.Length < 100 Then
                        _memberlist.ImageList = ActiproSoftware.SyntaxEditor.SyntaxEditor.ReflectionImageList
                        _memberlist.Clear()
                        _oldlist = "quickinfo"
                        For Each row As DataRow In foundrows
                            Select Case row("type").ToString
                                Case 1
                                    _memberlist.Add(New IntelliPromptMemberListItem(row("name").ToString, 15, "VBScript"))
                                Case 2
                                    _memberlist.Add(New IntelliPromptMemberListItem(row("name").ToString, 19, "Variable"))
                                Case 3
                                    _memberlist.Add(New IntelliPromptMemberListItem(row("name").ToString, 18, "Constant"))
                                Case 4
                                    _memberlist.Add(New IntelliPromptMemberListItem(row("name").ToString, 26, "Object"))
                                Case 5
                                    _memberlist.Add(New IntelliPromptMemberListItem(row("name").ToString, 16, "Argument der Methode """ + IntelliPrompt.EscapeMarkupText(row("Help").ToString) + """"))
                                Case 10
                                    Dim methodnames As String = row("name").ToString
                                    If (_includecurrent IsNot Nothing) Then
                                        If _includecurrent.ContainsKey(methodnames.ToLower) Then
                                            ' The description uses the second tab-separated field
                                            ' of the include entry for this name.
                                            _memberlist.Add(New IntelliPromptMemberListItem(methodnames, 14, "included method from " & (Split(_includecurrent(methodnames.ToLower).ToString, vbTab)(1))))
                                        Else
                                            _memberlist.Add(New IntelliPromptMemberListItem(methodnames, 14, "self-defined Method"))
                                        End If
                                    Else
                                        _memberlist.Add(New IntelliPromptMemberListItem(methodnames, 14, "self-defined Method"))
                                    End If
                            End Select
                        Next
                        If _memberlist.Visible = True Then
                            _memberlist.Abort()
                        End If
                        Me.SyntaxEditorMain.IntelliPrompt.ParameterInfo.ArrowKeySelectionEnabled = False
                        Return 1
                    End If
                    Return 0
            End Select
        End While

    End Function


    ''' <summary>
    ''' Creates the Keyword table with Name, Type and Help columns and fills it with every type
    ''' library entry whose isEvent is null, plus five fixed statements, all as type 1.
    ''' HandleShortcut then queries the working copy. Any exception, including adding a second table
    ''' named Keyword on a repeated call, is reported in a message box.
    ''' </summary>
    Private Sub InitTables()
        Try
            Dim oTable As DataTable

            Dim Column As DataColumn
            Dim Col As DataColumn
            oTable = New DataTable("Keyword")
            Column = New DataColumn("Name")
            Column.DataType = System.Type.GetType("System.String")
            oTable.Columns.Add(Column)
            Col = New DataColumn("Type")
            Col.DataType = System.Type.GetType("System.Int32")
            oTable.Columns.Add(Col)

            Column = New DataColumn("Help")
            Column.DataType = System.Type.GetType("System.String")
            oTable.Columns.Add(Column)
            _DataBaseQuickTip.Tables.Add(oTable)

            _DataBaseQuickTip.Tables("keyword").Rows.Clear()

            Dim blubl As DataSet = _typelibgenerator.GetObjectXML(New cRequestInfo("vbscript", "", ""), False, "").DataSet
            ' Without COM (off Windows) there is no VBScript type library; only the entries below are added.
            If blubl IsNot Nothing Then
                Dim rows() As DataRow = blubl.Tables("Typelib").Select("isEvent is null")
                For Each row As DataRow In rows
                    AddKey(row("Entry").ToString, 1, False, "")
                Next
            End If
            AddKey("On Error Resume Next", 1, False, "")
            AddKey("On Error Goto 0", 1, False, "")
            AddKey("Option Explicit", 1, False, "")
            AddKey("Set", 1, False, "")
            AddKey("WScript", 1, False, "")

            ' DataSet.Copy duplicates structure and rows, so later changes to the work copy leave
            ' _DataBaseQuickTip untouched.
            _DataBaseQuickTipWork = _DataBaseQuickTip.Copy


        Catch ex As Exception
            MessageBoxEx.Show("Ex " & ex.Message, "Editor", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Files ending in .snippet, compared case-insensitively, get the snippet image. Other files
    ''' get the locked or normal icon according to _readonly.
    ''' </summary>
    Friend Overrides Function GetIcon() As System.Drawing.Image
        If SyntaxEditorMain.Document.Filename IsNot Nothing Then
            If SyntaxEditorMain.Document.Filename.ToLower.EndsWith(".snippet") Then
                Return ImageListMemberList.Images.Item("snippetfile")
            End If
        End If
        If _readonly = True Then
            Return My.Resources.Resources.document_vb_new_locked
        Else
            Return My.Resources.Resources.document_vb_new
        End If
    End Function

    ''' <summary>
    ''' Exact, case-sensitive comparison of the member name with objSearch's string form. The
    ''' signature matches System.Reflection.MemberFilter.
    ''' </summary>
    Public Shared Function DelegateToSearchCriteria(ByVal objMemberInfo As MemberInfo, ByVal objSearch As [Object]) As Boolean
        If (objMemberInfo.Name.ToString() = objSearch.ToString()) Then
            Return True
        Else
            Return False
        End If
    End Function

    Sub OpenFile(ByVal path As String)
        Me._parent.OpenFile(path)
    End Sub

    Overrides Sub RecalcLayout()
    End Sub

    ''' <summary>
    ''' Any file name ending in .snippet, ignoring case, reports ".snippet"; every other document,
    ''' including one without a file name, reports ".vbs".
    ''' </summary>
    Friend Overrides Function GetDocType() As String

        If Me.SyntaxEditorMain.Document.Filename IsNot Nothing Then
            If Me.SyntaxEditorMain.Document.Filename.ToLower.EndsWith(".snippet") Then
                Return ".snippet"
            End If
        End If
        Return ".vbs"
    End Function

    <DoNotObfuscate()> _
    Friend Function isDirty() As Boolean
        Return Me.SyntaxEditorMain.Document.Modified
    End Function

    ''' <summary>
    ''' Reading this property changes _haltOnNextStep. State 1 while busy is shown returns True and
    ''' resets to 0. State 1 otherwise moves to 2 and returns False, so the next read returns True
    ''' and resets. Any other state returns the Boolean default False.
    ''' </summary>
    <DoNotObfuscate()> _
    Friend ReadOnly Property isPausedStep As Boolean
        Get
            If _haltOnNextStep = 1 Then
                If Me._doShowBusy = True Then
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
    Friend Function GetDocumentText() As String
        Return SyntaxEditorMain.Document.Text
    End Function

    ''' <summary>
    ''' An index at or past the line count gives "". Any other failure is suppressed and leaves
    ''' sLine as Nothing.
    ''' </summary>
    <DoNotObfuscate()> _
    Friend Function GetDocumentLineText(ByVal index As Integer) As String
        If index >= SyntaxEditorMain.Document.Lines.Count Then
            Return ""
        End If
        On Error Resume Next
        Dim sLine As String = SyntaxEditorMain.Document.Lines.Item(index).Text

        Return sLine
    End Function

    ''' <summary>
    ''' Both run-to-cursor and step-over are one-shot. Matching _toCursor clears it. The first line
    ''' at or after _stepover clears it and also resets GlobalVars._stepOut. Only otherwise does the
    ''' Breakpoint span indicator decide.
    ''' </summary>
    <DoNotObfuscate()> _
    Friend Function isBreakpointLine(ByVal index As Integer) As Boolean
        If index = _toCursor Then
            _toCursor = -1
            Return True
        End If
        If (_stepover > -1) Then
            If ((index >= _stepover)) Then
                _stepover = -1
                GlobalVars._stepOut = False
                Return True
            End If
        End If
        Return SyntaxEditorMain.Document.Lines.Item(index).SpanIndicators.Contains("Breakpoint")
    End Function

    ''' <summary>
    ''' Errors from a bad index are suppressed, leaving sLine at 0, so failures return 0 like the
    ''' guarded case.
    ''' </summary>
    <DoNotObfuscate()> _
    Friend Function GetLineOffset(ByVal index As Integer) As Integer
        If index > SyntaxEditorMain.Document.Lines.Count Then
            Return 0
        End If
        On Error Resume Next
        Dim sLine As Integer = SyntaxEditorMain.Document.Lines.Item(index).StartOffset
        Return sLine
    End Function

    ''' <summary>
    ''' The host is released before the session is exited.
    ''' </summary>
    Friend Sub cancelExecution()
        Me._parent.ReleaseHost()
        _parent.ExitSession()
    End Sub

    ''' <summary>
    ''' Pipe characters become spaces, and the text is shown with color 2, which sets the label's
    ''' color to red.
    ''' </summary>
    Friend Sub WriteStatus(ByVal text As String)
        text = text.Replace("|", " ")
        WriteStatus(text, 2, "")
    End Sub

    Delegate Sub _WriteStatus(ByVal text As String, ByVal color As Integer, ByVal toolTip As String)

    ''' <summary>
    ''' Calls from worker threads are re-invoked on the UI thread. Text is cut to 50 characters plus
    ''' "..." only when a tooltip is passed; a 60-character message becomes its first 50 characters
    ''' and "...". If the label already shows the same text, the method returns before touching the
    ''' color.
    ''' </summary>
    Friend Sub WriteStatus(ByVal text As String, ByVal color As Integer, Optional ByVal toolTip As String = "")
        If Me.InvokeRequired Then
            Me.Invoke(New _WriteStatus(AddressOf WriteStatus), text, color, toolTip)
        Else
            If toolTip <> "" Then
                If text.Length > 50 Then
                    text = text.Substring(0, 50) + "..."
                End If
            End If
            _statustext = text
            _statuscolor = color
            Dim statusBar As PSPlusApp = Me.ParentForm
            If statusBar IsNot Nothing Then
                If statusBar.LabelStatus.Text = text Then Exit Sub
                statusBar.LabelStatus.Text = text
                If color = 1 Then statusBar.LabelStatus.ForeColor = System.Drawing.Color.DarkBlue
                If color = 2 Then statusBar.LabelStatus.ForeColor = System.Drawing.Color.Red
                If color = 3 Then statusBar.LabelStatus.ForeColor = System.Drawing.Color.Green
                statusBar.LabelStatus.Refresh()
            End If
        End If
    End Sub

    Delegate Sub _ShowErrTooltip(ByVal message As String, ByVal line As Integer, ByVal offset As Integer, ByVal positionalmessage As String, ByVal errlength As Integer)

    Friend Sub ShowErrTooltip(ByVal message As String, ByVal line As Integer, ByVal offset As Integer, ByVal positionalmessage As String, ByVal errlength As Integer)
        If Me.InvokeRequired Then
            Me.Invoke(New _ShowErrTooltip(AddressOf ShowErrTooltip), message, line, offset, positionalmessage, errlength)
        Else
            WriteStatus(message, 2, positionalmessage & vbCrLf & message)

            ' Subtracting 1 from an offset of 0 does not fit UInt32 and throws. The column is then
            ' parsed from positionalmessage instead: the third colon field of its second line,
            ' minus 1, so a second line a:b:7 gives column 6.
            Dim myColumn As UInt32 = 0
            Try
                myColumn = offset - 1
            Catch ex As Exception
                Try
                    myColumn = CInt(positionalmessage.Split(CChar(vbLf))(1).Split(CChar(":"))(2)) - 1
                Catch ex2 As Exception
                    CLog.WriteLog("Error :" + ex2.Message & vbCrLf & ex2.Source & vbCrLf & ex2.StackTrace)
                End Try
            End Try


            ' Earlier syntaxerror line indicators are cleared before the new position is shown.
            SyntaxEditorMain.Document.LineIndicators.Clear("syntaxerror")
            Dim offsetPos As Integer
            Try

                offsetPos = SyntaxEditorMain.Document.Lines(line).StartOffset + myColumn

                SyntaxEditorMain.SelectedView.EnsureVisible(offsetPos, True)
                Dim myxyFine As Rectangle = SyntaxEditorMain.SelectedView.GetCharacterBounds(offsetPos)

                If ToolTip1.Active = True Then
                    ToolTip1.Hide(SyntaxEditorMain)
                End If
                ' The balloon is rebuilt on every error. The second Show call keeps it visible for
                ' 8000 ms next to the error character.
                ToolTip1.Dispose()
                ToolTip1 = New ToolTip()
                ToolTip1.Active = False
                ToolTip1.IsBalloon = True
                ToolTip1.ToolTipTitle = "Runtime Error"
                ToolTip1.ToolTipIcon = ToolTipIcon.Error

                message = ShortenTip(message)
                ToolTip1.Show(message, SyntaxEditorMain, myxyFine.Right, myxyFine.Bottom)
                ToolTip1.Active = True
                ToolTip1.Show(message, SyntaxEditorMain, myxyFine.Right, myxyFine.Bottom, 8000)


            Catch ex As Exception
                CLog.WriteLog("Error :" + ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
            End Try
            Try
                ' The squiggle uses the same line start plus column as the balloon, spanning
                ' errlength characters.
                Me.AddSquiggleLine(SyntaxEditorMain.Document.Lines(line).StartOffset + myColumn, errlength)
            Catch ex As Exception
                CLog.WriteLog("Error :" + ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
            End Try

        End If
    End Sub

    Public Overrides Sub CommentLine()
        Try
            ' Lines are commented with an apostrophe and a space; UncommentLine removes the same
            ' prefix.
            Me.SyntaxEditorMain.SelectedView.CommentLines("' ")
        Catch ex As Exception
            CLog.WriteLog("Error :" + ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        End Try
    End Sub

    Public Overrides Sub UncommentLine()
        Try
            Me.SyntaxEditorMain.SelectedView.UncommentLines("' ")
        Catch ex As Exception
            CLog.WriteLog("Error :" + ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        End Try
    End Sub

    Private Sub ButtonItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub ButtonItem2_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.ClearIndicators()
    End Sub

    Private Sub ButtonItem3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonItem3.Click
        ' Runs the whole script with normal options.
        Cmd_RunScript(run_options.normal, run_range.all)
    End Sub

    Private Sub ButtonItem6_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonItem6.Click
        cancelExecution()
    End Sub

    Private Sub ButtonItem7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.FindNextBreakpoint()
    End Sub

End Class
