' Builds PowerShell completion lists for either the active script editor or the command box.
' DoTabExpansion first runs LastWordFinder and GetWords over the text before and after the caret.
' It then stores the relevant text in a temporary PowerShell variable and asks tabexpansion2 for
' matches at the caret. Each CompletionResult becomes an ISenseListEntry with a markup
' description, and the list is returned with the replacement range and a search word. GetCmdlet
' resolves a typed word to a CmdletInfo through Get-Command. ResolveType finds methods or
' properties on loaded types and caches every answer, hits and misses, in a dictionary shared by
' all callers.
Imports System.Text.RegularExpressions
Imports System.Text
Imports System.Management.Automation
Imports PSP.Components.EditorSnapin
Imports PSP.Components
Imports ActiproSoftware.SyntaxEditor.IntelliPrompt
Namespace Components.CodeExpansion
Public Class CodeExpansion
    ''' <summary>
    ''' Overwritten with the executor passed to each DoTabExpansion call, so it holds the most
    ''' recent one.
    ''' </summary>
    Private Shared _exec As RalleNix.PowerShell.PSPlusExec
    <DoNotObfuscate()> _
  Friend Enum ISenseParameterSearchType
        positional = 0
        named = 1
        all = 2
    End Enum
    Private Shared _currenttrigger As String = ""
    ''' <summary>
    ''' Scans a sentence left to right, tracking quote state and collecting characters into a
    ''' buffer. Every time a word boundary is seen, the ReplacementIndex setter empties that buffer,
    ''' so once the scan ends the buffer holds only the last word.
    ''' </summary>
    Friend Class LastWordFinder
        Friend Sub New(ByVal sentence As String)
            Me.sentence = sentence
        End Sub

        Private sentence As String
        Private sentenceIndex As Integer

        ''' <summary>
        ''' Setting this property also empties the buffer. The buffer is sized to the sentence
        ''' length, and each character is consumed at most once, so Consume cannot run past its end.
        ''' </summary>
        Private Property ReplacementIndex() As Integer
            Get
                Return Me._replacementIndex
            End Get
            Set(ByVal value As Integer)
                Me.wordBuffer = New Char(Me.sentence.Length - 1) {}
                Me.wordBufferIndex = 0
                Me._replacementIndex = value
            End Set
        End Property

        Private _replacementIndex As Integer
        ''' <summary>
        ''' Flipped each time a quote closes. While it is True, the next separator or ')' ends the
        ''' quoted token and clears any quote state that is still open.
        ''' </summary>
        Private sequenceDueToEnd As Boolean
        Private wordBuffer As Char()
        Private wordBufferIndex As Integer

        ''' <summary>
        ''' Appends one character to the buffer. An index failure is logged rather than thrown, so
        ''' the scan carries on.
        ''' </summary>
        Private Sub Consume(ByVal c As Char)
            Try
                wordBuffer(wordBufferIndex) = c
                wordBufferIndex += 1
            Catch ex As Exception
                CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
            End Try
        End Sub

        ''' <summary>
        ''' Returns the word under construction at the end of the sentence. replacementIndexOut
        ''' receives that word's start offset, and closingQuote receives the quote needed to close
        ''' an open string, or an empty string. Example: "Get-Item 'C:\Pro" resets at the space
        ''' (index 10 → 9), and the opening quote sets index 10 while still being buffered. The
        ''' result is "'C:\Pro" with offset 10 and closingQuote "'".
        ''' </summary>
        Friend Function FindLastWord(<Runtime.InteropServices.Out()> ByRef replacementIndexOut As Integer, <Runtime.InteropServices.Out()> ByRef closingQuote As String) As String
            Dim inSingleQuote As Boolean = False
            Dim inDoubleQuote As Boolean = False
            ReplacementIndex = 0
            sentenceIndex = 0
            While sentenceIndex < sentence.Length
                Dim c As Char = sentence(sentenceIndex)
                Select Case c
                    Case "'"c
                        HandleQuote(inSingleQuote, inDoubleQuote, c)
                    Case """"c
                        HandleQuote(inDoubleQuote, inSingleQuote, c)
                    ' A backtick and the character after it are buffered as a pair. This keeps an
                    ' escaped quote, space or ')' from changing the scanner state.
                    Case "`"c
                        ' Skip next character
                        Consume(c)
                        sentenceIndex += 1
                        If sentenceIndex < sentence.Length Then
                            Consume(sentence(sentenceIndex))
                        End If
                    ' Outside quotes, a ')' starts a new word at its own position and is kept in
                    ' the buffer. For "(a)" the last word is therefore ")" at offset 2.
                    Case ")"c
                        If sequenceDueToEnd Then
                            sequenceDueToEnd = False
                            If inSingleQuote Then
                                inSingleQuote = False
                            End If
                            If inDoubleQuote Then
                                inDoubleQuote = False
                            End If
                            ReplacementIndex = sentenceIndex
                            Consume(c)
                        Else
                            If inSingleQuote OrElse inDoubleQuote Then
                                Consume(c)
                            Else
                                ReplacementIndex = sentenceIndex
                                Consume(c)
                            End If
                        End If
                    Case Else
                        ' Separators are not buffered, and the next word starts one position after
                        ' them. Inside an open quote, a separator is kept as part of the word.
                        If IsWhitespace(c) Then
                            If sequenceDueToEnd Then
                                sequenceDueToEnd = False
                                If inSingleQuote Then
                                    inSingleQuote = False
                                End If
                                If inDoubleQuote Then
                                    inDoubleQuote = False
                                End If
                                ReplacementIndex = sentenceIndex + 1
                            Else
                                If inSingleQuote OrElse inDoubleQuote Then
                                    Consume(c)
                                Else
                                    ReplacementIndex = sentenceIndex + 1
                                End If
                            End If
                        Else
                            Consume(c)
                        End If
                End Select
                sentenceIndex += 1
            End While

            Dim lastword As String = New String(wordBuffer, 0, wordBufferIndex)
            If inSingleQuote Then
                closingQuote = "'"
            Else
                If inDoubleQuote Then
                    closingQuote = """"
                Else
                    closingQuote = ""
                End If
            End If

            replacementIndexOut = ReplacementIndex


            ' strip off bad starting parenthesis
            If lastword.StartsWith("(") And lastword.Length > 1 Then
                lastword = lastword.Substring(1)
                replacementIndexOut += 1
            End If

            ' A trailing comma means the caret sits after a list separator. The word becomes empty
            ' and the offset moves past it, so "a,b," adds 4.
            If lastword.Trim.EndsWith(",") Then
                replacementIndexOut += lastword.Length
                lastword = ""
            End If
            Return lastword
        End Function

        ''' <summary>
        ''' The first argument is the quote kind just seen, and the second is the other kind. A
        ''' quote inside a string of the other kind is treated as a plain character.
        ''' </summary>
        Private Sub HandleQuote(ByRef inQuote As Boolean, ByRef inOppositeQuote As Boolean, ByVal c As Char)
            If inOppositeQuote Then
                Consume(c)
            Else
                If inQuote Then
                    Consume(c)
                    inQuote = False
                    If sequenceDueToEnd Then
                        ReplacementIndex = sentenceIndex + 1
                    End If
                    sequenceDueToEnd = Not sequenceDueToEnd
                Else
                    inQuote = True
                    ReplacementIndex = sentenceIndex + 1
                    Consume(c)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Tab, space, pipe, plus, asterisk, opening brace and equals all count as word separators.
        ''' </summary>
        Private Shared Function IsWhitespace(ByVal c As Char) As Boolean
            Return (vbTab & " |+*{=").LastIndexOf(c) > -1
        End Function
    End Class

    ''' <summary>
    ''' Keyed by the type name as given, a tab, then the member name. A stored Nothing records a
    ''' failed lookup, so later calls return it without searching again.
    ''' </summary>
    Private Shared resolveDict As New Dictionary(Of String, System.Reflection.MemberInfo)

    ''' <summary>
    ''' Narrows the text to what follows the last unclosed "{", then the last unclosed "(", and
    ''' keeps its first word. The caller's string is replaced with that word. Example: "foreach {
    ''' Get-Ch" becomes "Get-Ch", which is then passed to Get-Command.
    ''' </summary>
    Friend Shared Function GetCmdlet(ByRef cmdlet As String, ByVal exec As RalleNix.PowerShell.PSPlusExec) As System.Management.Automation.CmdletInfo
        Dim match As Match = Regex.Match(cmdlet, "\{([^\{\}]*)$")
        Dim strcmd As String
        If (match.Success) Then
            cmdlet = match.Groups(1).Value
        End If
        match = Regex.Match(cmdlet, "\(([^()]*)$")
        If (match.Success) Then
            cmdlet = match.Groups(1).Value
        End If

        If cmdlet.Trim = "" Then Return Nothing

        cmdlet = cmdlet.Trim.Split()(0) ' Just take first word. This is probably a parameter value

        strcmd = ""
        If cmdlet.Length > 0 Then
            ' Doubling single quotes keeps the name a single literal inside the quoted argument.
            strcmd = "Get-Command -type cmdlet,alias '" & cmdlet.Replace("'", "''") & "'"
        Else
            strcmd = "Get-Command -type cmdlet,alias"
        End If
        Dim output As Collections.ObjectModel.Collection(Of System.Management.Automation.PSObject) = exec.ExecuteCommand(strcmd)
        If Not output Is Nothing AndAlso output.Count > 0 Then
            ' Only the first Get-Command result is used. An alias is not a CmdletInfo, so its
            ' ResolvedCommand is read late-bound instead. If that cast fails, for example for an
            ' alias of a function, the error is logged and Nothing is returned.
            Dim result As System.Management.Automation.CmdletInfo = TryCast(output(0).BaseObject, System.Management.Automation.CmdletInfo)
            If result Is Nothing Then
                Try

                    result = CType(output(0).BaseObject.ResolvedCommand, System.Management.Automation.CmdletInfo)
                Catch ex As Exception
                    CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
                    Return Nothing
                End Try
            End If
            Return result
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' Splits a line on spaces and tabs, except inside quotes or inside a balanced group of "(" or
    ''' "{". On input caretposition is a character index; on output it is the index of the word
    ''' holding the caret. Example: "a (b c) d" with caret 3 gives the words "a", "(b c)" and "d",
    ''' with caret 1. A caret of -1 adds an empty word at index 0.
    ''' </summary>
    Friend Shared Function GetWords(ByVal line As String, ByRef caretposition As Integer) As Collections.ObjectModel.Collection(Of String)

        Dim inQuote As Boolean = False
        Dim inOppositeQuote As Boolean = False
        Dim char1 As Char
        Dim char2 As Char
        Dim quoteChar As Char
        Dim ocount As Integer = 0
        Dim sb As New Text.StringBuilder
        Dim words As New Collections.ObjectModel.Collection(Of String)
        Dim wordcaret As Integer = -1
        Dim i As Integer = 0
        Try
            If caretposition = -1 Then
                words.Add("")
                wordcaret = 0
            End If

            For Each c As Char In line
                If inQuote = False Then ' watch out for quotes.
                    Select Case c
                        ' A quote closes only on the same character, and backticks are not
                        ' considered here.
                        Case "'"c, """"c
                            inQuote = True
                            quoteChar = c
                        Case Else
                            ' now we are outside quotes handle balanced parentheses
                            If Not inOppositeQuote Then
                                Select Case c
                                    Case "("c
                                        inOppositeQuote = True
                                        char1 = c
                                        ocount += 1
                                        char2 = ")"c
                                    Case "{"c
                                        inOppositeQuote = True
                                        char1 = c
                                        ocount += 1
                                        char2 = "}"c
                                End Select
                            Else

                                Select Case c
                                    Case char1
                                        ocount += 1
                                    Case char2


                                        ocount -= 1
                                        ' Extra closing brackets clamp the count at zero instead
                                        ' of making it negative.
                                        If ocount < 1 Then
                                            ocount = 0
                                            inOppositeQuote = False
                                        End If
                                End Select
                            End If
                    End Select
                Else
                    If c = quoteChar Then
                        inQuote = False
                    End If
                End If

                ' in quote or parentheses , we need to escape space or tab
                If inQuote = False And inOppositeQuote = False Then
                    Select Case c
                        Case " "c, Chr(9)
                            ' Empty words are recorded only when the caret is exactly on the
                            ' separator. This gives the caret an empty slot between words.
                            If sb.ToString.Trim <> "" OrElse caretposition = i Then
                                words.Add(sb.ToString.Trim)
                                If wordcaret = -1 AndAlso i >= caretposition Then
                                    wordcaret = words.Count - 1 'this is the actual position in the array
                                End If
                                sb = New Text.StringBuilder
                            End If

                        Case Else
                            sb.Append(c)
                    End Select
                Else
                    sb.Append(c)

                End If
                i += 1
            Next
            If sb.Length > 0 Then

                words.Add(sb.ToString.Trim)
                If wordcaret = -1 AndAlso i >= caretposition Then wordcaret = words.Count - 1
            End If

            ' When the caret lies past every word, for example after a trailing space, an empty
            ' word is appended for it. A caret beyond the line length leaves the result at -1.
            If wordcaret = -1 AndAlso i >= caretposition Then

                words.Add("")
                wordcaret = words.Count - 1
            End If
            caretposition = wordcaret
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        End Try
        Return words
    End Function
    ''' <summary>
    ''' Case-insensitive name match, used as the MemberFilter in ResolveType.
    ''' </summary>
    Public Shared Function DelegateToSearchCriteria(ByVal objMemberInfo As System.Reflection.MemberInfo, ByVal objSearch As Object) As Boolean
        If objMemberInfo.Name.ToString.ToLower = objSearch.ToString.ToLower Then Return True
        Return False
    End Function
    ''' <summary>
    ''' Looks up the lowercased type name in GlobalVars.loadedAsm and searches public instance and
    ''' static methods before properties. The first match is cached. maxcount drops by one for each
    ''' search actually run, so it falls by one or two, and a cached answer leaves it unchanged.
    ''' </summary>
    Private Shared Function ResolveType(ByVal typename As String, ByVal member As String, ByRef maxcount As Integer) As System.Reflection.MemberInfo

        Dim key As String = typename + vbTab + member
        If resolveDict.ContainsKey(key) Then
            Return resolveDict.Item(key)
        End If
        If GlobalVars.loadedAsm.ContainsKey(typename.ToLower) Then
            maxcount = maxcount - 1
            Dim aminfo As System.Reflection.MemberInfo()
            ' find method or invoke member
            aminfo = GlobalVars.loadedAsm(typename.ToLower).FindMembers(System.Reflection.MemberTypes.Method, System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.Static Or System.Reflection.BindingFlags.Public, New System.Reflection.MemberFilter(AddressOf DelegateToSearchCriteria), member)
            If aminfo.Length <> 0 Then
                resolveDict.Add(key, aminfo(0))
                Return aminfo(0)
            End If
            maxcount = maxcount - 1
            ' find property or field member
            aminfo = GlobalVars.loadedAsm(typename.ToLower).FindMembers(System.Reflection.MemberTypes.Property, System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.Static Or System.Reflection.BindingFlags.Public, New System.Reflection.MemberFilter(AddressOf DelegateToSearchCriteria), member)
            If aminfo.Length <> 0 Then
                resolveDict.Add(key, (aminfo(0)))
                Return aminfo(0)
            End If

        End If
        ' A type that is not loaded, or has no such member, is cached as Nothing.
        resolveDict.Add(key, Nothing)
        Return Nothing
    End Function

    ''' <summary>
    ''' Replaces angle brackets with entities so tooltip text such as "&lt;string&gt;" is not read
    ''' as description markup.
    ''' </summary>
    Friend Shared Function EscapeDescription(ByVal text As String) As String
        text = text.Replace("<", "&lt;")
        text = text.Replace(">", "&gt;")
        Return text
    End Function
    ''' <summary>
    ''' Completions containing "=" or "," are left out of the list by DoTabExpansion.
    ''' </summary>
    Friend Shared Function ContainsExtra(ByVal [text] As String) As Boolean
        If [text].Contains("=") Or [text].Contains(",") Then Return True
        Return False
    End Function
    Private Shared _omitdesc As Boolean
    ''' <summary>
    ''' Always returns True and reports its findings through result. The command box is the control
    ''' named "ct"; otherwise the active editor's whole document and caret offset are used.
    ''' </summary>
    Friend Shared Function DoTabExpansion(ByVal trigger As String, ByVal sentence As String, ByVal remainingSentence As String, ByVal exec As RalleNix.PowerShell.PSPlusExec, ByRef result As ISenseResultWrapper, ByRef funcdef As EditorSnapin.FuncDef, ByVal omitdesc As Boolean) As Boolean
        _exec = exec
        Dim sentencefinder As New LastWordFinder(sentence)
        Dim replacementIndex As Integer
        Dim closingQuote As String
        Dim allCompletionResults As Collections.ObjectModel.Collection(Of System.Management.Automation.CompletionResult)
        Dim completionResults As CommandCompletion
        Dim replacementIndex2 As Integer = -1
        closingQuote = ""
        Dim commandKind As Integer = 0
        Dim prevkind As String = ""
        Dim lastword As String = sentencefinder.FindLastWord(replacementIndex2, closingQuote)
        Dim searchword As String = ""
        Dim searchphrase As String = ""

        Try

            If (lastword.Trim = "" And (remainingSentence = "" OrElse remainingSentence.StartsWith(" ") OrElse remainingSentence.StartsWith(ControlChars.Tab))) = False Then

                Dim words As Collections.ObjectModel.Collection(Of String) = GetWords(lastword + remainingSentence, 1)
                searchphrase = words(0)
                If searchphrase.EndsWith(")") Then searchphrase = searchphrase.Substring(0, searchphrase.Length - 1)


            End If
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        End Try

        Dim caretpos As Integer = 0
        Dim text2 As String = Nothing
        Dim residualtext As String

        If GlobalVars._mainapp.ActiveControl.Name <> "ct" Then
            ' Use text from active editor as we need to get parsing errors
            residualtext = GlobalVars._mainapp._ActiveEditor.SyntaxEditorMain.Document.Text.Replace(vbNewLine, vbCr)
            replacementIndex = GlobalVars._mainapp._ActiveEditor.SyntaxEditorMain.Caret.Offset
        Else
            'command text box is active
            residualtext = sentence ' delegate will get other stuff
            replacementIndex = sentence.Length ' caret is at end
        End If

        Dim filtertext As String = residualtext.Substring(0, replacementIndex)
        ' The unescaped copy is kept because the replacement range from tabexpansion2 indexes into
        ' the text as it was sent, not into the escaped form.
        text2 = residualtext
        ' Doubling single quotes lets the text be embedded in a single-quoted PowerShell literal.
        residualtext = residualtext.Replace("'", "''") 'leave this as single or create an error on the command line

        Dim rndmax As Integer = 99999999
        Dim rndmin As Integer = 10000000


        ' Rnd() is in [0,1), so the number falls between 10000000 and 99999999. For example, 0.5
        ' gives 55000000, making the variable $_55000000.
        Dim tabvarnum As Integer = CInt(Math.Floor((rndmax - rndmin + 1) * Rnd())) + rndmin
        Dim tabvarname As String = "$_" & tabvarnum
        ' The script text goes through a variable rather than being spliced into the tabexpansion2
        ' command. The variable is removed right after the call.
        exec.ExecuteCommand(tabvarname & "='" & residualtext & "'")
        Dim output As System.Collections.ObjectModel.Collection(Of PSObject) = exec.ExecuteCommand("tabexpansion2 -inputScript " & tabvarname & " -cursorColumn " & replacementIndex)
        exec.ExecuteCommand("remove-variable " & tabvarname.Replace("$", ""))
        Dim results As New Collections.ObjectModel.Collection(Of ISenseListEntry)
        ' The first output item is taken to be the CommandCompletion that tabexpansion2 returns.
        completionResults = CType(output(0).BaseObject, CommandCompletion)
        allCompletionResults = completionResults.CompletionMatches
        For Each match As System.Management.Automation.CompletionResult In allCompletionResults
            ' The temporary variable exists in the session during completion, so its own name is
            ' dropped along with entries that ContainsExtra rejects.
            If match.CompletionText.Equals(tabvarname) Or ContainsExtra(match.CompletionText) Then
            Else
                Dim lentry As New ISenseListEntry
                lentry.Kind = match.ResultType
                lentry.Name = match.ListItemText
                lentry.Fullname = match.CompletionText
                If match.ResultType = System.Management.Automation.CompletionResultType.Command Then
                    ' Command entries get two links, with "F1:" and "searchCmdlet:" targets
                    ' followed by the command text, for the description view to handle.
                    lentry.Description = "<b><br/>" + match.ResultType.ToString + "</b><br/>" + EscapeDescription(match.ToolTip) + "<br/><img src=""F1""/><a href=""F1:" + match.CompletionText + """>" + ActiproSoftware.SyntaxEditor.IntelliPrompt.EscapeMarkupText("  Get Help") + "</a> " + " "c + "<img src=""F1""/><a href=""searchCmdlet:" + match.CompletionText + """>" + ActiproSoftware.SyntaxEditor.IntelliPrompt.EscapeMarkupText("  Search Internet") + "</a>"
                Else
                    lentry.Description = "<b><br/>" + match.ResultType.ToString + "</b><br/>" + EscapeDescription(match.ToolTip)
                End If
                Dim resultKind As System.Management.Automation.CompletionResultType = match.ResultType
                results.Add(lentry)
            End If


        Next
        Dim replacementLength As Integer
        With completionResults
            ' The range from tabexpansion2 replaces the offset from FindLastWord. Example:
            ' "Get-Ch" with the caret at 6 gives index 0 and length 6, so the search word is
            ' "Get-Ch".
            replacementIndex2 = .ReplacementIndex
            replacementLength = .ReplacementLength
            searchword = text2.Substring(replacementIndex2, replacementLength)
        End With

        'For typename delegate can parse.
        If GlobalVars._mainapp.ActiveControl.Name.Equals("ct") Then
            If trigger.Equals("$") Or trigger.Equals(".") Then
                searchword = ""
            ElseIf searchword.Equals("-") Then
                searchword = ""
            ElseIf trigger.Equals(ControlChars.Tab) And searchword.Contains(".") Then
                If searchword.LastIndexOf(".") = searchword.Length - 1 Then
                    searchword = ""
                Else
                    searchword = searchword.Substring(searchword.LastIndexOf(".") + 1)
                End If
            ElseIf searchword.Contains("\") Then
                If searchword.LastIndexOf("\") = searchword.Length - 1 Then
                    searchword = ""
                Else
                    searchword = searchword.Substring(searchword.LastIndexOf("\") + 1)
                End If
            End If
        End If

        ' Bundles the filtered entries with the replacement start, the search word and the
        ' replacement length.
        result = New ISenseResultWrapper(results, replacementIndex2, searchword, replacementLength)

        Return True
    End Function

End Class
End Namespace
