' Syntax language for the editor, built on the dynamic outlining language, that adds word
' characters, reformats a text range from its tokens and decides which tokens open and close
' outline regions. FormatTextRange reads tokens from the start of the range and rebuilds the text
' with one tab for each brace or parenthesis still open. It then writes the result back in a
' single replacement and records in GlobalVars.keytokenoffset where GlobalVars.keytoken lands in
' the new text. GetTokenOutliningAction assigns outline keys from token keys, and
' SetOutliningNodeCollapsedText later labels a node from the key of the token at the node's start.
' Parsing and IntelliPrompt calls go to the base class, except that exceptions from the lexical
' parse are swallowed.
Imports ActiproSoftware.SyntaxEditor
Imports ActiproSoftware.SyntaxEditor.Addons.Web
Imports ActiproSoftware.SyntaxEditor.Addons.Dynamic
Imports ActiproSoftware.SyntaxEditor.Addons.DotNet
Imports System.Text

Namespace Components.EditorSQL
Class SQLPlusLanguage

    Inherits DynamicOutliningSyntaxLanguage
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

    ''' <summary>
    ''' Every read calls Add on the collection of the finder that the base returns, so "$" and "-"
    ''' count as word characters and a hyphenated or $-prefixed name selects as one word. DirectCast
    ''' throws InvalidCastException if the base finder is not a DefaultWordBreakFinder.
    ''' </summary>
    Public Overrides ReadOnly Property WordBreakFinder() As IWordBreakFinder
        Get
            Dim finder As IWordBreakFinder = MyBase.WordBreakFinder
            DirectCast(finder, DefaultWordBreakFinder).WordContainsAdditionalCharacters.Add("$"c)
            DirectCast(finder, DefaultWordBreakFinder).WordContainsAdditionalCharacters.Add("-"c)

            Return finder
        End Get
    End Property

    Public Overrides ReadOnly Property FormattingSupported() As Boolean
        Get
            Return True
        End Get
    End Property

    ''' <summary>
    ''' Appends each token's text to a buffer, adding tabs at line starts and adjusting spacing
    ''' around some token IDs, then replaces the range with the buffer.
    ''' </summary>
    Public Overrides Sub FormatTextRange(ByVal document As ActiproSoftware.SyntaxEditor.Document, ByVal textRange As ActiproSoftware.SyntaxEditor.TextRange)
        ' Formatting begins at the token that contains the range's start offset, which need not be
        ' a token that begins exactly there.
        Dim tokenStream As TokenStream = document.GetTokenStream(document.GetTextStream(textRange.StartOffset).Token)

        Dim Formatted As New StringBuilder

        ' tctr is the indent depth in tabs. The tokens that emit "{" or "(" raise it, and those
        ' that emit "}" or ")" lower it, never below zero.
        Dim tctr As Integer = 0
        Dim appendctr As Integer = 0
        ' startline stays True until the first indented token of a line writes its tabs. newline
        ' stays True only until the first token whose ID is not 19, 20, 1 or 2, and nothing sets
        ' it back.
        Dim startline As Boolean = True
        Dim newline As Boolean = True
        Dim tokentext As String = ""
        Dim token As TokenBase = Nothing
        ' lasttoken lets the ID 13 branch choose its spacing from the token before it.
        Dim lasttoken As TokenBase

        Do
            lasttoken = token
            token = CType(tokenStream.Read, TokenBase)

            ' Compared by identity: when the marker token is reached, its position in the output
            ' so far, counted without carriage returns, is stored before the token itself is
            ' appended.
            If token Is GlobalVars.keytoken Then
                GlobalVars.keytokenoffset = Formatted.ToString.Replace(vbCr, "").Length
            End If

            ' A token that ends past the range is not written, so the replacement stops at the
            ' last token that lies wholly inside the range.
            If token.EndOffset > textRange.EndOffset Then
                Exit Do
            Else
                ' appendctr counts line breaks written after content, and any token whose ID is
                ' neither 1 nor 2 resets it.
                If token.ID <> 2 And token.ID <> 1 Then
                    appendctr = 0
                End If

                Select Case token.ID
                    ' ID 19 text is written as is and ends the line-start state without writing
                    ' indentation tabs.
                    Case 19
                        startline = False
                        Formatted.Append(document.GetTokenText(token))
                    Case 20
                        ' ID 20 text is dropped at the start of a line once newline has turned
                        ' False; before any other content it is kept.
                        If Not startline Or newline Then Formatted.Append(document.GetTokenText(token))

                    Case 13

                        newline = False
                        If startline Then
                            startline = False
                            Formatted.Append(Chr(9), tctr)
                        End If
                        Dim lastid As Integer = -1
                        If lasttoken IsNot Nothing Then lastid = lasttoken.ID
                        ' When the token before has ID 31 or 32, the text gets a space on each
                        ' side. "++" and "--" stay tight, and the trailing space is also skipped
                        ' when the next token has ID 1.
                        Select Case lastid
                            Case 31, 32
                                tokentext = document.GetTokenText(token)
                                Dim isplusplus As Boolean = (tokentext = "++" Or tokentext = "--")
                                If lastid <> 1 And Not isplusplus Then Formatted.Append(" ")
                                Formatted.Append(document.GetTokenText(token))
                                If tokenStream.Peek.ID <> 1 And Not isplusplus Then Formatted.Append(" ")
                            Case Else
                                Formatted.Append(document.GetTokenText(token))
                        End Select
                    ' ID 1 text is trimmed and an all-blank run shrinks to one space. At a line
                    ' start it is dropped, so the tabs written later set the indentation alone.
                    Case 1
                        If Not startline Then
                            tokentext = document.GetTokenText(token).Trim
                            If tokentext = "" Then
                                tokentext = " "
                            End If
                            Formatted.Append(tokentext)
                        End If

                    ' After content, ID 2 re-arms startline so the next line gets its tabs; before
                    ' any content it only writes the line break.
                    Case 2
                        If Not newline Then
                            appendctr = appendctr + 1
                            Formatted.AppendLine()
                            startline = True
                        Else
                            Formatted.AppendLine()
                        End If

                    Case 7
                        newline = False
                        If startline Then
                            startline = False
                            Formatted.Append(Chr(9), tctr)
                        End If
                        Formatted.Append("{")
                        tctr += 1

                    Case 8
                        newline = False
                        If startline Then
                            startline = False
                            ' tctr is raised to at least 1 first, so tctr - 1 is never negative,
                            ' which Append would reject. For example, "{" at depth 0 makes tctr 1,
                            ' the next line gets one tab, and a "}" on its own line gets none and
                            ' returns tctr to 0.
                            If tctr < 1 Then tctr = 1
                            Formatted.Append(Chr(9), tctr - 1)
                        End If
                        Formatted.Append("}")
                        tctr -= 1
                        If tctr < 0 Then
                            tctr = 0
                        End If
                    ' Parentheses indent exactly like braces, so an argument list spread over
                    ' several lines sits one tab deeper.
                    Case 25
                        newline = False
                        If startline Then
                            startline = False
                            Formatted.Append(Chr(9), tctr)
                        End If
                        Formatted.Append("(")
                        tctr += 1
                    Case 26
                        newline = False
                        If startline Then
                            startline = False
                            If tctr < 1 Then tctr = 1
                            Formatted.Append(Chr(9), tctr - 1)
                        End If
                        Formatted.Append(")")
                        tctr -= 1
                        If tctr < 0 Then
                            tctr = 0
                        End If

                    Case Else
                        newline = False
                        If startline Then
                            startline = False
                            Formatted.Append(Chr(9), tctr)
                        End If
                        ' Before a here-string end token, trailing tabs and spaces are removed
                        ' from the buffer, including the tabs just written, so the token starts at
                        ' column 0. For example, a buffer ending in CR LF TAB TAB loses its last
                        ' two characters; if the whitespace run starts at index 0, end_ stays 0
                        ' and nothing is removed.
                        If token.Key = "HereStringEndToken" Then
                            Dim end_ As Integer = 0
                            Dim idx As Integer = Formatted.Length - 1
                            While idx >= 0 AndAlso (Formatted(idx) = Chr(9) Or Formatted(idx) = " "c)
                                end_ = idx
                                idx = idx - 1
                            End While

                            If end_ <> 0 Then
                                Formatted.Remove(end_, Formatted.Length - end_)
                            End If
                        End If
                        Formatted.Append(document.GetTokenText(token))
                End Select


                ' The document end is checked after the token is written, so the final token is
                ' kept when the range runs to the end.
                If tokenStream.IsDocumentEnd Then
                    Exit Do
                End If
            End If
        Loop
        ' Replace the entire region
        document.ReplaceText(CType(1, ActiproSoftware.SyntaxEditor.DocumentModificationType), textRange, Formatted.ToString(), ActiproSoftware.SyntaxEditor.DocumentModificationOptions.CheckReadOnly)
    End Sub

    Public Sub New()
        MyBase.New
    End Sub

    ''' <summary>
    ''' Passes the key and the secure flag straight to the base constructor.
    ''' </summary>
    Public Sub New(ByVal key As String, ByVal secure As Boolean)
        MyBase.new(key, secure)
    End Sub

    ''' <summary>
    ''' Sets the outline key and action for the token at the stream position. Both ByRef outputs
    ''' keep their incoming values when no rule applies.
    ''' </summary>
    Public Overrides Sub GetTokenOutliningAction(ByVal tokenStream As TokenStream, ByRef outliningKey As String, ByRef tokenAction As OutliningNodeAction)
        Dim token As IToken = tokenStream.Peek
        Dim tokenkey As String = token.Key

        ' Reads tokens in reverse back to a ParamToken, adding one for each opening and
        ' subtracting one for each closing parenthesis. Only a net depth of exactly 1 ends the
        ' ParamBlock, for example two openings and one closing passed on the way back. Any other
        ' depth falls through to branches that don't match this key.
        If tokenkey = "CloseParenthesisToken" Then
            Dim depth As Integer = 0
            While tokenStream.Position > 0

                Dim Tok As TokenBase = CType(tokenStream.ReadReverse, TokenBase)
                Select Case Tok.Key
                    Case "OpenParenthesisToken"
                        depth += 1
                    Case "CloseParenthesisToken"
                        depth -= 1
                    Case "ParamToken"
                        Exit While
                End Select
            End While
            If depth = 1 Then
                outliningKey = "ParamBlock"
                tokenAction = OutliningNodeAction.[End]
                Return
            End If

        End If

        ' A token without a key gets no outline action.
        If tokenkey Is Nothing Then

        ElseIf tokenkey = "HereStringStartToken" Then
            tokenAction = OutliningNodeAction.Start
            outliningKey = "Here-String"
        ElseIf tokenkey = "HereStringEndToken" Then
            tokenAction = OutliningNodeAction.[End]
            outliningKey = "Here-String"
        ElseIf tokenkey = "CommentStartToken" Then
            ' A comment start opens a node only when its end token is found on a later line. On
            ' the same line the action is None, and if no end is found nothing is set.
            If tokenStream.Find("CommentEndToken", True) Then
                Dim stokenStart As DocumentPosition = tokenStream.Document.OffsetToPosition(tokenStream.Peek().StartOffset)
                Dim htokenStart As DocumentPosition = tokenStream.Document.OffsetToPosition(token.StartOffset)

                If stokenStart.Line = htokenStart.Line Then
                    tokenAction = OutliningNodeAction.None
                Else
                    outliningKey = "multilinecomment"
                    tokenAction = OutliningNodeAction.Start
                End If
                Return
            End If
        ElseIf tokenkey = "ParamToken" Then
            outliningKey = "ParamBlock"
            tokenAction = OutliningNodeAction.Start
        ElseIf tokenkey = "CommentEndToken" Then
            outliningKey = "multilinecomment"
            tokenAction = OutliningNodeAction.[End]
        ElseIf tokenkey = "BlockCommentStartToken" Then
            outliningKey = "BlockComment"
            tokenAction = OutliningNodeAction.Start
        ElseIf tokenkey = "BlockCommentEndToken" Then
            outliningKey = "BlockComment"
            tokenAction = OutliningNodeAction.[End]
        ElseIf tokenkey = "OpenRegionTag" Then
            outliningKey = "CodeBlockRegion"
            tokenAction = OutliningNodeAction.Start
        ElseIf tokenkey = "CloseRegionTag" Then
            outliningKey = "CodeBlockRegion"
            tokenAction = OutliningNodeAction.[End]
        ElseIf tokenkey = "OpenCurlyBraceToken" Then
            ' Braces follow the same rule: a forward search for the closing brace, and a node
            ' starts only when it lies on another line.
            If tokenStream.Find("CloseCurlyBraceToken", True) Then
                Dim stokenStart As DocumentPosition = tokenStream.Document.OffsetToPosition(tokenStream.Peek().StartOffset)
                Dim htokenStart As DocumentPosition = tokenStream.Document.OffsetToPosition(token.StartOffset)

                If stokenStart.Line = htokenStart.Line Then
                    tokenAction = OutliningNodeAction.None
                Else
                    outliningKey = "CodeBlock"
                    tokenAction = OutliningNodeAction.Start
                End If
                Return
            End If
        ElseIf tokenkey = "CloseCurlyBraceToken" Then
            ' Searches backward for an opening brace and ends the CodeBlock only if it is on
            ' another line. This mirrors the start side, so a one-line pair creates neither a
            ' start nor an end.
            If tokenStream.Find("OpenCurlyBraceToken", False) Then
                Dim stokenStart As DocumentPosition = tokenStream.Document.OffsetToPosition(tokenStream.Peek().StartOffset)
                Dim htokenStart As DocumentPosition = tokenStream.Document.OffsetToPosition(token.StartOffset)

                If stokenStart.Line = htokenStart.Line Then
                    tokenAction = OutliningNodeAction.None
                Else
                    outliningKey = "CodeBlock"
                    tokenAction = OutliningNodeAction.[End]
                End If
            End If

        End If
    End Sub

    Public Overrides Function PerformAutomaticOutlining(ByVal document As Document, ByVal parseTextRange As TextRange) As TextRange
        Dim ret As TextRange = MyBase.PerformAutomaticOutlining(document, parseTextRange)

        Return ret
    End Function

    ''' <summary>
    ''' Any exception from the base lexical parse is discarded, and the requested range is returned
    ''' as if it had been parsed.
    ''' </summary>
    Public Overrides Function PerformLexicalParse(ByVal document As ActiproSoftware.SyntaxEditor.Document, ByVal parseTextRange As ActiproSoftware.SyntaxEditor.TextRange, ByVal parseTarget As ActiproSoftware.SyntaxEditor.ILexicalParseTarget) As ActiproSoftware.SyntaxEditor.TextRange
        Dim t As TextRange
        Try
            t = MyBase.PerformLexicalParse(document, parseTextRange, parseTarget)
        Catch ex As Exception
            t = parseTextRange
        End Try
        Return t
    End Function

    Public Overrides Sub PerformSemanticParse(ByVal document As ActiproSoftware.SyntaxEditor.Document, ByVal parseTextRange As ActiproSoftware.SyntaxEditor.TextRange, ByVal flags As ActiproSoftware.SyntaxEditor.SemanticParseFlags)
        MyBase.PerformSemanticParse(document, parseTextRange, flags)
    End Sub

    ''' <summary>
    ''' Chooses the label from the key of the token found at the node's start offset; a token
    ''' without a key leaves the label unchanged.
    ''' </summary>
    Public Overrides Sub SetOutliningNodeCollapsedText(ByVal node As ActiproSoftware.SyntaxEditor.OutliningNode)
        Dim tc As TokenCollection = node.Document.Tokens
        Dim toctr As Integer = tc.IndexOf(node.StartOffset)
        Dim tokenkey As String = tc.Item(toctr).Key

        If tokenkey Is Nothing Then Exit Sub

        Select Case tokenkey
            Case "OpenCurlyBraceToken"

                node.CollapsedText = "..."
                Exit Sub

            ' This case has no statements, so a region is the only key that reaches the code after
            ' the Select.
            Case "OpenRegionTag"

            Case "BlockCommentStartToken"

                ' lastchar is the trimmed length of the text after the first two characters, minus
                ' 2, capped at 30. For example, a node whose text after the first two characters
                ' trims to 5 characters shows "# " plus the next 3 characters plus "...". When
                ' lastchar is 0 or less no label is set, and any exception yields "Block Comment".
                Dim lastchar As Integer = node.Text.Substring(2).Trim.Length - 2
                If lastchar > 30 Then lastchar = 30
                If lastchar > 0 Then
                    Try
                        node.CollapsedText = "# " & node.Text.Substring(2, lastchar).Replace(vbNewLine, " ").Trim & "..."
                    Catch ex As Exception
                        node.CollapsedText = "Block Comment"
                    End Try
                End If
                Exit Sub

            Case "ParamToken"
                node.CollapsedText = "Parameters"
                Exit Sub

            Case "HereStringStartToken"
                node.CollapsedText = "Here-String"
                Exit Sub

            ' Any other key, including comment starts, is labelled "Block Comment".
            Case Else
                node.CollapsedText = "Block Comment"
                Exit Sub

        End Select

        ' A region's label runs from the first non-blank token after the node start up to the next
        ' line start, trimmed, or "..." when that is empty.
        Dim ts As TextStream = node.Document.GetTextStream(node.StartOffset)
        ts.GoToNextNonWhitespaceToken()
        Dim Start As Integer = ts.Offset
        ts.GoToNextDocumentLineStart()
        Dim r As New TextRange(Start, ts.Offset)
        Dim text As String = node.Document.GetSubstring(r).Trim
        If text.Length > 0 Then
            node.CollapsedText = text
        Else
            node.CollapsedText = "..."
        End If

    End Sub

    ''' <summary>
    ''' These four IntelliPrompt overrides only forward to the base class.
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
