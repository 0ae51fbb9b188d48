' Plugs a scripting language into the SyntaxEditor dynamic-language framework. It turns on
' IntelliPrompt and formatting, and it treats '$' and '-' as part of words. FormatTextRange
' rebuilds a text range token by token, re-indenting each line with tabs by brace and parenthesis
' depth. GetTokenOutliningAction decides from each token's key whether an outlining node starts or
' ends there. SetOutliningNodeCollapsedText reads the key of the token at a node's start to pick
' its collapsed label, so the two must agree on key names. Formatting also writes a shared offset
' into GlobalVars when it passes GlobalVars.keytoken.
Option Explicit On

Imports PSP.Profile
Imports PSP.GlobalVars
Imports System.Text

Imports ActiproSoftware
Imports ActiproSoftware.SyntaxEditor
Imports ActiproSoftware.SyntaxEditor.Addons.Dynamic

Namespace Components.EditorSnapin
    ''' <summary>
    ''' Language definition whose outlining is decided token by token from token keys; most
    ''' IntelliPrompt and parse overrides just forward to the base class.
    ''' </summary>
    Friend Class PSPlusLanguage
        Inherits DynamicOutliningSyntaxLanguage

        ''' <summary>
        ''' This flag and the two after it only advertise support; the matching Show... overrides at
        ''' the end of the class call straight through to the base.
        ''' </summary>
        Public Overrides ReadOnly Property IntelliPromptCodeSnippetsSupported() As Boolean
            Get
                Return True
            End Get
        End Property

        Public Overrides ReadOnly Property IntelliPromptMemberListSupported() As Boolean
            Get
                Return True
            End Get
        End Property

        Public Overrides ReadOnly Property IntelliPromptParameterInfoSupported() As Boolean
            Get
                Return True
            End Get
        End Property

        'Treat symbol string as additional word characters as an aggregate so variables with '$'
        'and command-lets can be considered words as a whole for IntelliPrompt purposes
        Public Overrides ReadOnly Property WordBreakFinder() As IWordBreakFinder
            Get
                ' The base finder is cast to DefaultWordBreakFinder, so a base that returned
                ' another implementation would make DirectCast throw InvalidCastException.
                Dim aWordBreakFinder As IWordBreakFinder = MyBase.WordBreakFinder

                ' With '$' and '-' counted as word characters, a variable such as "$name" or a
                ' hyphenated command name forms a single word instead of splitting at the symbol.
                DirectCast(aWordBreakFinder, DefaultWordBreakFinder).WordContainsAdditionalCharacters.Add("$"c)
                DirectCast(aWordBreakFinder, DefaultWordBreakFinder).WordContainsAdditionalCharacters.Add("-"c)

                Return aWordBreakFinder
            End Get
        End Property

        Public Overrides ReadOnly Property FormattingSupported() As Boolean
            Get
                Return True
            End Get
        End Property

        ''' <summary>
        ''' Reads tokens from the start of the range and appends them to a new buffer, dropping each
        ''' line's original leading whitespace and writing indentLv tabs before the first visible
        ''' token instead. Braces and parentheses raise or lower indentLv, and the whole range is
        ''' then replaced in one call.
        ''' </summary>
        Public Overrides Sub FormatTextRange(ByVal document As Document, ByVal textRange As TextRange)

            ' The stream begins at the token that contains the range start, so a range starting
            ' mid-token is formatted from the start of that token.
            Dim TS As TokenStream = document.GetTokenStream(document.GetTextStream(textRange.StartOffset).Token)
            Dim formatted As StringBuilder = New StringBuilder

            'Keep track of the indent level
            Dim indentLv As Integer = 0
            ' Counts consecutive line breaks; every visible token resets it to zero.
            Dim sln As Integer = 0

            ' True while at the start of a line before any visible token: leading whitespace is
            ' discarded, and the first visible token writes the tabs and clears the flag.
            Dim expectIndent As Boolean = True
            ' Stays true until the first operator, brace, parenthesis, Begin or other code token;
            ' until then line breaks do not re-arm expectIndent.
            Dim start As Boolean = True
            Dim line As String = ""

            Dim lastToken As TokenBase = Nothing
            ' Set by a Begin token, it makes the next '{' write indentLv tabs even when that brace
            ' is not first on its line, and is cleared there.
            Dim uninden As Boolean = False

            While True

                ' The previous token is kept so operator spacing can tell whether whitespace
                ' already came before the operator.
                Dim tempToken As TokenBase = lastToken
                lastToken = TS.Read()

                'for tracking purposes
                If lastToken Is GlobalVars.keytoken Then
                    ' Stores the key token's offset in the new text with carriage returns removed,
                    ' so each line break counts as one character; e.g. a buffer of "a" CR LF "b"
                    ' gives 3.
                    GlobalVars.keytokenoffset = formatted.ToString.Replace(Chr(13), "").Length
                End If

                ' Stops at the first token whose end lies past the range end; that token is not
                ' appended.
                If lastToken.EndOffset > textRange.EndOffset Then Exit While

                'Way too smart for my own good... came up with
                'the darndest way to ensure that the previous line
                'counter stayed set...
                If lastToken.ID <> DotNetTokenID.LineTerminator AndAlso lastToken.ID <> DotNetTokenID.Whitespace Then
                    sln = 0
                End If

                'Figure out which token is where
                Select Case lastToken.ID
                    '#COMMENT
                    Case DotNetTokenID.Comment
                        ' A comment at a line start is written with no tabs, because its leading
                        ' whitespace was already dropped; clearing expectIndent keeps whitespace
                        ' after it on that line.
                        expectIndent = False
                        formatted.Append(document.GetTokenText(lastToken))
                        '#REGION
                    Case DotNetTokenID.Region
                        ' Region directives get indentation only after the first code token;
                        ' before that they are written flush left.
                        If expectIndent And Not start Then
                            expectIndent = False
                            formatted.Append(vbTab, indentLv)
                        End If
                        formatted.Append(document.GetTokenText(lastToken))
                        '#OPERATOR
                    Case DotNetTokenID.Operator
                        start = False
                        If expectIndent Then
                            expectIndent = False
                            formatted.Append(vbTab, indentLv)
                        End If

                        'Space out +/-/*/= etc   (also ++ -- for PS)
                        Select Case lastToken.ID

                            Case DotNetTokenID.PlusSign, DotNetTokenID.MinusSign

                                Dim lastOp As String = document.GetTokenText(lastToken)
                                ' "++" and "--" get no padding; for a single sign a space is added
                                ' on each side unless whitespace is already there, e.g. "a+b"
                                ' becomes "a + b" and "a + b" stays as it is.
                                Dim lastOpSkip As Boolean = lastOp = "++" Or lastOp = "--"

                                ' No leading space is added when there is no previous token, i.e.
                                ' when the operator is the very first token read.
                                If tempToken IsNot Nothing AndAlso tempToken.ID <> DotNetTokenID.Whitespace AndAlso Not lastOpSkip Then formatted.Append(" ")
                                formatted.Append(document.GetTokenText(lastToken))
                                If TS.Peek.ID <> DotNetTokenID.Whitespace AndAlso Not lastOpSkip Then formatted.Append(" ")


                            Case Else
                                formatted.Append(document.GetTokenText(lastToken))
                        End Select
                        '#WHITESPACES = SPACE
                    Case DotNetTokenID.Whitespace
                        ' A whitespace token trims to an empty string, so any run of spaces or
                        ' tabs inside a line becomes exactly one space; at a line start it is
                        ' dropped and tabs are written later.
                        If Not expectIndent Then
                            line = document.GetTokenText(lastToken).Trim()
                            If line = "" Then line = " "
                            formatted.Append(line)
                        End If
                        '#LINETERMINATOR
                    Case DotNetTokenID.LineTerminator
                        ' Once code has started, each line break re-arms indentation so the next
                        ' line's first visible token writes indentLv tabs.
                        If Not start Then
                            '#PRECOUNT THIS LINE
                            sln = sln + 1
                            formatted.AppendLine()
                            expectIndent = True
                        Else
                            formatted.AppendLine()
                        End If
                        '#OPEN CURLY BRACKET
                    Case DotNetTokenID.OpenCurlyBrace
                        start = False
                        If expectIndent Or uninden Then
                            expectIndent = False
                            ' Here the brace may be mid-line when uninden forced it, so tabs can
                            ' appear inside a line after a Begin token.
                            formatted.Append(vbTab, indentLv)
                            uninden = False
                        End If
                        formatted.Append("{")
                        ' Each '{' raises the level for the following lines, e.g. a '{' at level 0
                        ' makes the next line start with one tab.
                        indentLv = indentLv + 1
                        '#CLOSED CURLY BRACKET
                    Case DotNetTokenID.CloseCurlyBrace
                        start = False
                        If expectIndent Then
                            expectIndent = False

                            ' Clamping to 1 before subtracting keeps the tab count non-negative
                            ' when a closing brace has no opener; e.g. at level 2 a line starting
                            ' with '}' gets one tab, then the level drops to 1.
                            If indentLv < 1 Then
                                indentLv = 1
                            End If

                            formatted.Append(vbTab, indentLv - 1)
                        End If
                        formatted.Append("}")
                        indentLv = indentLv - 1
                        ' The level never goes below zero, so surplus closing braces do not pull
                        ' later lines further left.
                        If indentLv < 0 Then indentLv = 0
                        '#OPEN PARENTHESIS
                    Case DotNetTokenID.OpenParenthesis
                        start = False
                        If expectIndent Then
                            expectIndent = False
                            formatted.Append(vbTab, indentLv)
                        End If
                        formatted.Append("(")
                        ' Parentheses indent like braces, so continuation lines of a multi-line
                        ' argument list get one more tab.
                        indentLv = indentLv + 1
                        '#CLOSED PARENTHESIS
                    Case DotNetTokenID.CloseParenthesis
                        start = False
                        If expectIndent Then
                            expectIndent = False
                            If indentLv < 1 Then
                                indentLv = 1
                            End If
                            formatted.Append(vbTab, indentLv - 1)
                        End If
                        formatted.Append(")")
                        indentLv = indentLv - 1
                        If indentLv < 0 Then indentLv = 0

                        'PS only tokens
                        'BeginToken
                    Case DotNetTokenID.PS_Begin
                        start = False
                        If expectIndent Then
                            expectIndent = False
                            formatted.Append(vbTab, indentLv)
                        End If
                        formatted.Append(document.GetTokenText(lastToken))
                        ' Flags the following '{' to receive indentation even if it sits on the
                        ' Begin line.
                        uninden = True

                        '#DON'T KNOW ABOUT THIS TOKEN
                    Case Else
                        'Current line is no longer empty
                        start = False
                        If expectIndent Then
                            expectIndent = False
                            formatted.Append(vbTab, indentLv)
                        End If
                        'Remove trailing spaces before herestring end token
                        If lastToken.Key = "HereStringEndToken" Then
                            Dim i As Integer = 0
                            Dim rm As Integer = 0
                            For i = formatted.Length - 1 To 0 Step -1
                                If formatted.Chars(i) = vbTab Or formatted.Chars(i) = Chr(32) Then
                                    rm = i
                                Else
                                    Exit For
                                End If
                            Next
                            If (rm <> 0) Then formatted.Remove(rm, formatted.Length - rm)
                        End If
                        formatted.Append(document.GetTokenText(lastToken))

                End Select

                ' Apart from a token passing the range end, reaching the document end is the only
                ' way out of the loop.
                If TS.IsDocumentEnd Then
                    Exit While
                End If

            End While

            'replace the whole text range with the new formatted string
            document.ReplaceText(DocumentModificationType.Format, textRange, formatted.ToString, DocumentModificationOptions.CheckReadOnly)
        End Sub

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Passes the language key and secure flag through to the dynamic language base.
        ''' </summary>
        Public Sub New(ByVal key As String, ByVal secure As Boolean)
            MyBase.New(key, secure)
        End Sub

        ''' <summary>
        ''' Looks at the token at the current position without consuming it and sets outliningKey
        ''' and tokenAction from its key; keys not listed leave both parameters unchanged. The
        ''' brace, comment and parenthesis cases move the stream with Find or ReadReverse.
        ''' </summary>
        Public Overrides Sub GetTokenOutliningAction(ByVal tokenStream As TokenStream, ByRef outliningKey As String, ByRef tokenAction As OutliningNodeAction)

            ' Get the current token
            Dim token As IToken = tokenStream.Peek

            'determine outlinging behavior based on token key
            Dim tokenKey As String = token.Key

            Select Case tokenKey

                ' Walking backward, pCount is opens minus closes between this token and the
                ' nearest earlier ParamToken. For "param($a, ($b))" the last ')' scores 1 and ends
                ' the ParamBlock, while the inner ')' scores 2. With no ParamToken the walk goes
                ' to the stream start and the same test applies.
                Case "CloseParenthesisToken"     ' Param Block Region (multi line function args)
                    Dim pCount As Integer = 0
                    While tokenStream.Position > 0
                        Dim backToken As TokenBase = CType(tokenStream.ReadReverse, TokenBase)

                        Select Case backToken.Key
                            Case "OpenParenthesisToken"
                                pCount += 1
                            Case "CloseParenthesisToken"
                                pCount -= 1
                            Case "ParamToken"
                                Exit While
                        End Select
                    End While

                    If (pCount = 1) Then
                        outliningKey = "ParamBlock"
                        tokenAction = OutliningNodeAction.End
                    End If

                Case "HereStringStartToken"   ' Here-String Region
                    tokenAction = OutliningNodeAction.Start
                    outliningKey = "Here-String"

                Case "HereStringEndToken" 'Here-String Region
                    tokenAction = OutliningNodeAction.End
                    outliningKey = "Here-String"

                Case "CommentStartToken"    ' Single-line Comment Region
                    ' A start and end on the same line get no node; if they span lines, a
                    ' multilinecomment node starts. If no end token is found, nothing is set.
                    If tokenStream.Find("CommentEndToken", True) Then

                        Dim t1 As DocumentPosition = tokenStream.Document.OffsetToPosition(tokenStream.Peek.StartOffset)
                        Dim t2 As DocumentPosition = tokenStream.Document.OffsetToPosition(token.StartOffset)

                        If t1.Line = t2.Line Then
                            tokenAction = OutliningNodeAction.None
                        Else
                            outliningKey = "multilinecomment"
                            tokenAction = OutliningNodeAction.Start
                        End If
                    End If

                Case "ParamToken"    ' Param Block Region
                    outliningKey = "ParamBlock"
                    tokenAction = OutliningNodeAction.Start

                Case "CommentEndToken"
                    ' This end is reported no matter whether the matching start token opened a
                    ' node.
                    outliningKey = "multilinecomment"
                    tokenAction = OutliningNodeAction.End

                Case "BlockCommentStartToken"   ' Multi-line Comment Region
                    outliningKey = "BlockComment"
                    tokenAction = OutliningNodeAction.Start

                Case "BlockCommentEndToken" ' Multi-line Comment Region
                    outliningKey = "BlockComment"
                    tokenAction = OutliningNodeAction.End

                Case "OpenRegionTag" ' User Region
                    outliningKey = "CodeBlockRegion"
                    tokenAction = OutliningNodeAction.Start

                Case "CloseRegionTag" ' User Region
                    outliningKey = "CodeBlockRegion"
                    tokenAction = OutliningNodeAction.End

                Case "OpenCurlyBraceToken" ' Code Block Region (Multi-line)

                    ' Only the first '}' after this brace is used for the line test, so a one-line
                    ' block such as "{ $a }" gets no node while a block spanning lines starts
                    ' CodeBlock.
                    If tokenStream.Find("CloseCurlyBraceToken", True) Then

                        Dim t1 As DocumentPosition = tokenStream.Document.OffsetToPosition(tokenStream.Peek.StartOffset)
                        Dim t2 As DocumentPosition = tokenStream.Document.OffsetToPosition(token.StartOffset)

                        If t1.Line = t2.Line Then
                            tokenAction = OutliningNodeAction.None
                        Else
                            outliningKey = "CodeBlock"
                            tokenAction = OutliningNodeAction.Start
                        End If
                    End If

                Case "CloseCurlyBraceToken" 'Code Block Region (Multi-line)

                    ' Searches backward to the nearest earlier '{' and ends a CodeBlock only when
                    ' that brace is on a different line.
                    If tokenStream.Find("OpenCurlyBraceToken", False) Then
                        Dim t1 As DocumentPosition = tokenStream.Document.OffsetToPosition(tokenStream.Peek.StartOffset)
                        Dim t2 As DocumentPosition = tokenStream.Document.OffsetToPosition(token.StartOffset)

                        If t1.Line = t2.Line Then
                            tokenAction = OutliningNodeAction.None
                        Else
                            outliningKey = "CodeBlock"
                            tokenAction = OutliningNodeAction.End
                        End If
                    End If

            End Select

        End Sub

        ''' <summary>
        ''' Delegates unchanged to the base implementation.
        ''' </summary>
        Public Overrides Function PerformAutomaticOutlining(ByVal document As Document, ByVal parseTextRange As TextRange) As TextRange
            ' Call the base function to perform automatic outlining  so default is Expanded
            Return MyBase.PerformAutomaticOutlining(document, parseTextRange)
        End Function

        Public Overrides Function PerformLexicalParse(ByVal document As Document, ByVal parseTextRange As TextRange, ByVal parseTarget As ILexicalParseTarget) As TextRange

            Dim txtRange As TextRange

            ' Any exception from the base lexical parse is swallowed, and the requested range is
            ' returned as if parsed, so editing is not interrupted.
            Try
                txtRange = MyBase.PerformLexicalParse(document, parseTextRange, parseTarget)
            Catch
                txtRange = parseTextRange
            End Try

            Return txtRange
        End Function

        Public Overrides Sub PerformSemanticParse(ByVal document As ActiproSoftware.SyntaxEditor.Document, ByVal parseTextRange As ActiproSoftware.SyntaxEditor.TextRange, ByVal flags As ActiproSoftware.SyntaxEditor.SemanticParseFlags)
            MyBase.PerformSemanticParse(document, parseTextRange, flags)
        End Sub

        ''' <summary>
        ''' Picks the label from the key of the token at the node's start offset. Every listed case
        ''' except OpenRegionTag returns early, so only region nodes reach the code after the Select
        ''' and take their label from the rest of their first line.
        ''' </summary>
        Public Overrides Sub SetOutliningNodeCollapsedText(ByVal node As OutliningNode)
            ' Retrieve the first token on the start line
            Dim tokens As TokenCollection = node.Document.Tokens
            Dim token As IToken = tokens(tokens.IndexOf(node.StartOffset))

            ' Set the collapsed text depending on the region type
            Select Case token.Key

                Case "OpenCurlyBraceToken" ' Code Block Region (Multi -line )
                    node.CollapsedText = "..."
                    Return

                Case "OpenRegionTag"            ' Region Block

                Case "BlockCommentStartToken"   ' Multi-line Comment Region
                    ' Skips the two opening characters and subtracts two for the closing
                    ' delimiter, capped at 30; e.g. a remainder trimming to 10 characters gives
                    ' cmtLen 8. When cmtLen is 0 or less, no label is set here.
                    Dim cmtLen As Integer = node.Text.Substring(2).Trim.Length - 2
                    If cmtLen > 30 Then cmtLen = 30

                    If cmtLen > 0 Then
                        ' The substring starts at index 2 of the untrimmed text while cmtLen was
                        ' measured after trimming, so an out-of-range cut falls back to "Block
                        ' Comment".
                        Try
                            node.CollapsedText = "# " & node.Text.Substring(2, cmtLen).Replace(vbCrLf, " ").Trim & "..."
                        Catch ex As Exception
                            node.CollapsedText = "Block Comment"
                        End Try
                    End If
                    Return
                Case "ParamToken"
                    node.CollapsedText = "Parameters"
                    Return
                Case "HereStringStartToken"
                    node.CollapsedText = "Here-String"
                    Return
                ' Nodes started by CommentStartToken, and any other key, land here and are
                ' labelled "Block Comment".
                Case Else ' Block Comment
                    node.CollapsedText = "Block Comment"
                    Return

            End Select

            ' Takes the text from the first non-whitespace token after the node start up to the
            ' next line start and trims it; an empty result shows "...".
            Dim sn As TextStream = node.Document.GetTextStream(node.StartOffset)
            sn.GoToNextNonWhitespaceToken()
            Dim startOff As Integer = sn.Offset
            sn.GoToNextDocumentLineStart()
            Dim endOff As Integer = sn.Offset
            Dim line As TextRange = New TextRange(startOff, endOff)

            Dim txt As String = node.Document.GetSubstring(line).Trim

            If txt.Length > 0 Then
                node.CollapsedText = txt
            Else
                node.CollapsedText = "..."
            End If
        End Sub

        ''' <summary>
        ''' Each Show... override here and below only forwards to the base implementation.
        ''' </summary>
        Public Overrides Function ShowIntelliPromptInsertSnippetPopup(ByVal syntaxEditor As ActiproSoftware.SyntaxEditor.SyntaxEditor, ByVal labelText As String, ByVal type As ActiproSoftware.SyntaxEditor.CodeSnippetTypes) As Boolean

            Return MyBase.ShowIntelliPromptInsertSnippetPopup(syntaxEditor, labelText, type)
        End Function

        Public Overrides Function ShowIntelliPromptMemberList(ByVal syntaxEditor As ActiproSoftware.SyntaxEditor.SyntaxEditor) As Boolean
            Return MyBase.ShowIntelliPromptMemberList(syntaxEditor)
        End Function


        Public Overrides Function ShowIntelliPromptParameterInfo(ByVal syntaxEditor As ActiproSoftware.SyntaxEditor.SyntaxEditor) As Boolean
            Return MyBase.ShowIntelliPromptParameterInfo(syntaxEditor)
        End Function


        Public Overrides Function ShowIntelliPromptQuickInfo(ByVal syntaxEditor As ActiproSoftware.SyntaxEditor.SyntaxEditor) As Boolean
            Return MyBase.ShowIntelliPromptQuickInfo(syntaxEditor)
        End Function


    End Class

End Namespace
