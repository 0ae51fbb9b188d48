' Supplies PowerShell completion lists and parameter hints for a SyntaxEditor control. Each
' trigger handler reads the text or tokens to the left of the caret, asks the host application in
' _parent to run PowerShell commands or compute completions, fills an IntelliPromptMemberList and
' shows it over the word being typed. DoTrigger handles completions the host computes, which come
' back either as a dictionary of IntellisenseItem or as an ISenseResultWrapper. DoTrigger2 sends
' token-driven cases to helpers that query get-member, get-command, get-alias, the registry or the
' loaded assemblies. DoTrigger resets _isNoFS and refreshes _currentLocation; GetImageIndex reads
' both when it resolves file icons.
Imports ActiproSoftware.SyntaxEditor.Addons.Dynamic
Imports System.Data.SqlClient
Imports ActiproSoftware.SyntaxEditor
Imports System.Text.RegularExpressions
Imports System.Reflection
Imports Microsoft.Win32
Imports System.IO
Imports System.Management.Automation
Imports System.Management.Automation.Language
Imports System.Collections.ObjectModel
Imports PSP.Components.CodeExpansion

Namespace Components.EditorSQL
Friend Class SQLLanguage
    ''' <summary>
    ''' Set to True by GetImageIndex once a "property" name turns out to be neither a file nor a
    ''' directory, after which GetImageIndex stops probing the disk; DoTrigger sets it back to False
    ''' on every call.
    ''' </summary>
    Private _isNoFS As Boolean = False
    ''' <summary>
    ''' Working directory reported by the host's get-location, refreshed each time DoTrigger builds
    ''' a list; GetImageIndex combines relative names with it.
    ''' </summary>
    Private _currentLocation As String = ""
    ''' <summary>
    ''' Host that runs every PowerShell query; DoTrigger returns False when it is Nothing, while the
    ''' other methods use it without a check.
    ''' </summary>
    Private _parent As PSPlusApp

#Region "events"
    ''' <summary>
    ''' Raised with True before and False after slow lookups (assembly reflection, registry scans)
    ''' so the UI can show a busy cursor around them.
    ''' </summary>
    Public Event WaitCursor(ByVal active As Boolean)
#End Region

#Region "asyncmethods"
#End Region


#Region "standardmethods"

    Sub New(ByVal mainapp As PSPlusApp)
        _parent = mainapp
    End Sub

    ''' <summary>
    ''' Has the shape of a System.Reflection MemberFilter predicate: it is True when the member's
    ''' name equals the search object's ToString, compared case-sensitively.
    ''' </summary>
    Public Shared Function DelegateToSearchCriteria(ByVal objMemberInfo As MemberInfo, ByVal objSearch As Object) As Boolean
        If objMemberInfo.Name.ToString = objSearch.ToString Then
            Return True
        Else
            Return False
        End If
    End Function


    ''' <summary>
    ''' Returns True only when a member list was actually shown; every other path, including an open
    ''' list or an active snippet session, ends at End Function and gives the default False.
    ''' quoteText comes back as "'" when a completion had a trailing quote removed, otherwise as "".
    ''' </summary>
    Public Function DoTrigger(ByRef triggername As String, ByRef editor As SyntaxEditor, ByRef memberlist As IntelliPromptMemberList, ByVal specialchar As String, ByRef quoteText As String) As Boolean

        ' Per-call reset so that an earlier failed file-system lookup doesn't stop icon resolution
        ' for this request.
        _isNoFS = False
        quoteText = ""
        If _parent IsNot Nothing Then

            ' Without an acquired host no completion can be computed, so the request is dropped.
            If Not _parent.AcquireHost() Then
                Return False
            End If

        Else
            Return False
        End If


        ' Parameter info is hidden first so the tooltip and the member list never show at the same
        ' time.
        If editor.IntelliPrompt.ParameterInfo.Visible Then
            editor.IntelliPrompt.ParameterInfo.Hide()
        End If
        ' A list is rebuilt only when none is open and no code snippet is being filled in;
        ' otherwise the call falls through and returns False.
        If Not memberlist.Visible And Not editor.IntelliPrompt.CodeSnippets.IsActive Then
            memberlist.Clear()

            ' Caret column within the current line; txt is the part of the line to the left of the
            ' caret.
            Dim currentpos As Integer = editor.Caret.Offset - editor.SelectedView.CurrentDocumentLine.StartOffset
            Dim txt As String = editor.SelectedView.CurrentDocumentLine.Text.Substring(0, currentpos)

            Dim nextWord As String = ""
            Dim arrfw() As String

            ' nextWord is the text right of the caret up to the first |, ; or =. For example, with
            ' the caret after "Get-" in "Get-Item -Path x; dir", nextWord is "Item -Path x ".
            If editor.SelectedView.CurrentDocumentLine.Text.Length > currentpos Then
                arrfw = Regex.Split(editor.SelectedView.CurrentDocumentLine.Text.Substring(currentpos), "[|;=]")
                If arrfw.Length > 0 Then
                    nextWord = arrfw(0)
                End If
            End If


            ' Tabs are expanded to four spaces before the text goes to the host, so column-based
            ' positions match its view of the line.
            txt = txt.Replace(vbTab, "    ")
            Dim pos As DocumentPosition = editor.Caret.DocumentPosition
            Dim line As String

            ' Joins backtick-continued lines. It walks up from the line above the caret while each
            ' trimmed line ends with a backtick and prepends that line minus the backtick. For
            ' example, "Get-ChildItem `" above "  -Pa" gives txt "Get-ChildItem   -Pa"; the walk
            ' stops at the first line without a trailing backtick.
            For i As Integer = pos.Line - 1 To 0 Step -1
                line = editor.Document.Lines(i).Text.Trim
                If Not line.EndsWith("`") Then
                    Exit For
                End If
                txt = line.Substring(0, line.Length - 1) + txt
            Next


            Dim oblist As Object = Nothing
            Dim historyword As String = ""
            ' Refreshed before the lookup so that GetImageIndex resolves relative names against
            ' the shell's current directory.
            _currentLocation = _parent.ExecuteSilentReturnString("get-location")
            Dim fullresults As String = ""
            Dim listVisible As Boolean

            ' Relative paths are normalised to backslash form before being handed to the
            ' completion engine.
            If txt.Contains("./") Then
                txt = txt.Replace("./", ".\")
            End If

            ' Each case that computes completions passes the text plus specialchar, the text after
            ' the caret and a trigger character ("$", "-", tab or "."); historyword and
            ' fullresults start empty and are read afterwards to size the replaced range.
            Select Case triggername

                ' Cases with no body leave oblist as Nothing, so the method returns False for
                ' them.
                Case "autocomplete"

                Case "var"
                    oblist = _parent.GetContextMenu(txt & specialchar, nextWord, "$", historyword, listVisible, True, fullresults)
                    Exit Select

                Case "autocomplete2"
                    oblist = _parent.GetContextMenu(txt & specialchar, nextWord, "-", historyword, listVisible, True, fullresults)

                Case "objectmembernet"
                    oblist = _parent.GetContextMenu(txt & specialchar, nextWord, Chr(9), historyword, listVisible, True, fullresults)

                Case "altes"
                    oblist = _parent.GetContextMenu(txt & specialchar, nextWord, Chr(9), historyword, listVisible, True, fullresults)
                Case "space"
                Case "tab", "statics"
                    oblist = _parent.GetContextMenu(txt & specialchar, nextWord, Chr(9), historyword, listVisible, True, fullresults)
                Case "args"

                Case "objectmember"
                    oblist = _parent.GetContextMenu(txt & specialchar, nextWord, ".", historyword, listVisible, True, fullresults)

                Case "filepath"

                ' An unexpected trigger name is reported to the user, and no list is built.
                Case Else
                    DevComponents.DotNetBar.MessageBoxEx.Show("Triggername """ + triggername + """ is unknown.")
                    oblist = Nothing
            End Select

            If oblist Is Nothing Then
                Return False
            End If

            ' Matching ignores case, and "$" is allowed inside the typed prefix so variable names
            ' keep filtering while being typed.
            memberlist.CaseSensitiveMatch = False
            memberlist.AllowedCharacters.Add("$"c)
            ' First result shape: a dictionary of IntellisenseItem, each mapped to a list item by
            ' its ImageKey.
            If TypeOf oblist Is Dictionary(Of String, IntellisenseItem) Then

                Dim vardotpos As Integer = 0
                Dim searchlength As Integer = 0

                If historyword.StartsWith("$") Then

                    vardotpos = historyword.LastIndexOfAny(".") + 1

                    If vardotpos > 0 Then
                        searchlength = historyword.Length - vardotpos + 1
                    End If
                Else

                    searchlength = historyword.Length + 1
                End If
                ' Keeps only the text after the last space, pipe, closing parenthesis or tab; for
                ' example "dir | Get-Chi" becomes "Get-Chi". This length is used later as the
                ' replacement width.
                Dim pos2 As Integer = fullresults.LastIndexOfAny(" |)" & vbTab)

                If pos2 > -1 Then
                    If fullresults.Length > pos2 Then
                        fullresults = fullresults.Substring(pos2 + 1)
                    Else
                        fullresults = fullresults.Substring(pos2)
                    End If

                End If

                ' extralen is the number of characters left of the caret that the chosen item will
                ' replace; it starts as the whole history word.
                Dim extralen As Integer = historyword.Length
                Dim args As Boolean = False

                For Each iti As IntellisenseItem In oblist.Values
                    Dim proc As String = iti.Processed
                    Select Case iti.ImageKey.ToLower

                        Case "argument"

                            ' An argument entry may carry a description after a tab:
                            ' "Path<tab>Specifies the path" becomes display text "Path" with
                            ' description "Specifies the path". Only the first two tab-separated
                            ' parts are used.
                            If proc.Contains(Chr(9)) Then

                                Dim itemlines() As String = proc.Split(Chr(9))

                                Dim itempr As New IntelliPromptMemberListItem(itemlines(0), memberlist.ImageList.Images.IndexOfKey("argument"))
                                itempr.Description = itemlines(1)
                                memberlist.Add(itempr)
                            Else

                                ' A plain argument inserts its unprocessed form and sets extralen
                                ' to 0 and args to True; a history word starting with "-" sets the
                                ' width again further down.
                                Dim itempr As New IntelliPromptMemberListItem(proc, memberlist.ImageList.Images.IndexOfKey("argument"), "", iti.Unprocessed, "")
                                memberlist.Add(itempr)
                                extralen = 0
                                args = True
                            End If

                        Case "method"
                            ' Methods insert the name plus "(" before the caret and ")" after it,
                            ' so the caret lands between the parentheses.
                            Dim itempr As New IntelliPromptMemberListItem(proc, memberlist.ImageList.Images.IndexOfKey(iti.ImageKey), "", iti.Processed + "(", ")")
                            memberlist.Add(itempr)
                        Case "class"
                            Dim itempr As New IntelliPromptMemberListItem(proc, memberlist.ImageList.Images.IndexOfKey(iti.ImageKey), "", iti.Processed, "")
                            memberlist.Add(itempr)

                        Case "property", "namespace", "function", "alias", "cmdlet"
                            Dim itempr As New IntelliPromptMemberListItem(proc, memberlist.ImageList.Images.IndexOfKey(iti.ImageKey), "", iti.Processed, "")
                            memberlist.Add(itempr)
                        ' Remaining kinds, such as paths. A name flagged as containing spaces gets
                        ' a leading double quote; any trailing quote of either kind is then
                        ' removed and quoteText is set to "'". For example, unprocessed text `My
                        ' Dir"` with isSpaceFile becomes `"My Dir` and quoteText becomes "'".
                        Case Else

                            If iti.isSpaceFile Then
                                iti.Unprocessed = """" + iti.Unprocessed
                            End If

                            If iti.Unprocessed.EndsWith(""""c) Or iti.Unprocessed.EndsWith("'"c) Then
                                iti.Unprocessed = iti.Unprocessed.Substring(0, iti.Unprocessed.Length - 1)
                                quoteText = "'"
                            End If
                            Dim itempr As New IntelliPromptMemberListItem(proc, memberlist.ImageList.Images.IndexOfKey(iti.ImageKey), "", iti.Unprocessed, "")
                            memberlist.Add(itempr)


                            args = True
                    End Select


                Next

                ' Width rule when no argument or path item was added: start from the trimmed
                ' fullresults length, then, if the history word has a separator after its first
                ' character, take only the part after the last separator. For example, "$x.Len"
                ' has "." at index 2, so extralen = 6 - 2 - 1 = 3, which replaces "Len".
                If Not args Then

                    extralen = fullresults.Length
                    Dim arr() As Char = New Char() {"."c, ":"c, "\"c, "|"c, ";"c}

                    Dim seppos As Integer = historyword.LastIndexOfAny(arr)
                    If seppos > 0 Then
                        extralen = historyword.Length - seppos - 1
                    End If

                Else

                    ' With arguments present, a history word such as "-Pa" is replaced whole
                    ' (extralen 3); otherwise extralen keeps its earlier value.
                    If historyword.StartsWith("-") Then

                        extralen = historyword.Length

                    End If

                End If

                ' An empty list is not shown, so the caller can tell through False that nothing
                ' was offered.
                If memberlist.Count = 0 Then
                    Return False

                End If

                Dim dt As DynamicToken = editor.SelectedView.GetCurrentToken
                Dim dts As TokenStream = editor.Document.GetTokenStream(dt)
                dt = dts.ReadReverse()

                ' The list covers the extralen characters just before the caret; for example,
                ' caret offset 20 and extralen 3 select offsets 17 to 20, so accepting an item
                ' overwrites the typed prefix.
                If extralen > 0 Then

                    If Not IsComplex(historyword) Then
                        memberlist.Show(editor.Caret.Offset - extralen, extralen)
                    Else
                        memberlist.Show(editor.Caret.Offset - extralen, extralen)
                    End If
                Else

                    memberlist.Show(editor.Caret.Offset - extralen, extralen)

                End If

                Return True

            End If


            ' Second result shape: an ISenseResultWrapper, reached only when oblist is not the
            ' dictionary type. A double quote is also allowed in the prefix here because path
            ' completions may start with one.
            memberlist.CaseSensitiveMatch = False
            memberlist.AllowedCharacters.Add("$"c)
            memberlist.AllowedCharacters.Add("""")
            PlusHost.main.advancedResult = Nothing
            Try

                ' If oblist is some other type this cast throws; the Catch below logs the error
                ' and the method then returns False.
                Dim obrw As ISenseResultWrapper = DirectCast(oblist, ISenseResultWrapper)

                ' oblist is typed Object, so Entries is resolved by late binding at run time.
                For Each mi As ISenseListEntry In oblist.Entries
                    Dim textpost As String = ""
                    Dim textafter As String = ""
                    Dim textbefore As String = ""
                    Dim position As String = Nothing
                    Dim imagekey As String = ""

                    ' Maps each entry kind to an image key plus optional text placed before or
                    ' after the name. Kinds 24, 25, 21 and 22 add an opening single or double
                    ' quote, 16 appends "]::", 18 appends "]", and History entries use key "p"
                    ' plus their position (position 3 gives "p3"). Select Case uses the first
                    ' matching case.
                    Select Case mi.Kind
                        Case 23
                            imagekey = "file"
                        Case 24
                            imagekey = "file"
                            textbefore = "'"
                        Case 25
                            imagekey = "file"
                            textbefore = """"
                        Case 20
                            imagekey = "folder"
                        Case 21
                            imagekey = "folder"
                            textbefore = "'"
                        Case 22
                            imagekey = "folder"
                            textbefore = """"
                        Case CompletionResultType.Text
                            imagekey = "cmdlet"
                        Case CompletionResultType.Property
                            imagekey = "file"
                        Case CompletionResultType.ProviderContainer
                            imagekey = "function"
                        Case CompletionResultType.Command
                            imagekey = "function"
                        Case CompletionResultType.ProviderItem
                            imagekey = "file"
                        Case CompletionResultType.Variable
                            imagekey = "class"
                        Case 16
                            imagekey = "class"
                            textafter = "]::"
                            position = "i"
                        Case 17
                            imagekey = "class"
                        Case 18
                            imagekey = "enum"
                            textafter = "]"
                        Case CompletionResultType.ParameterName
                            imagekey = "enum"
                        Case CompletionResultType.ParameterValue
                            imagekey = "namespace"
                        Case 14, 15
                            imagekey = "namespace"
                        Case CompletionResultType.Method
                            imagekey = "class"
                        Case CompletionResultType.Namespace
                            imagekey = "method"
                            textafter = "("
                            position = "i"
                        Case CompletionResultType.Keyword
                            imagekey = "property"
                            textafter = "("
                        Case CompletionResultType.Type
                            imagekey = "property"
                        Case CompletionResultType.History
                            If mi.Position > -1 Then
                                imagekey = "p" & mi.Position
                            End If
                        Case Else

                    End Select


                    ' Entries with a help target not containing "#" get two help anchors appended
                    ' to their description; static members use the searchStatic scheme, others
                    ' search. For example, target "System.String" with name "Format" links to
                    ' "System.String.Format".
                    If mi.MSDN <> "" Then


                        Try

                            If mi.MSDN.Contains("#") Then
                            Else
                                If mi.isStatic Then
                                    Dim sta As ISenseListEntry = mi
                                    sta.Description = sta.Description + "<br/><img src=""F1""/><a href=""msdn:" + mi.MSDN + "." + mi.Name + """>visit MSDN Online</a>" + _
                                                " <img src=""F1""/><a href=""searchStatic:" + mi.MSDN + "." + mi.Name + """>Search Internet and Get Examples</a>"
                                Else
                                    Dim sta As ISenseListEntry = mi
                                    sta.Description = sta.Description + "<br/><img src=""F1""/><a href=""msdn:" + mi.MSDN + "." + mi.Name + """>visit MSDN Online</a>" + _
                                                " <img src=""F1""/><a href=""search:" + mi.MSDN + "." + mi.Name + """>Search Internet and Get Examples</a>"
                                End If
                            End If

                        Catch ex As Exception
                            ' A failure while building the description is only logged; the entry
                            ' is still added below.
                            CLog.WriteLog("Error :" + ex.Message + Chr(13) + Chr(10) + ex.Source + Chr(13) + Chr(10) + ex.StackTrace)

                        End Try
                    End If

                    ' The inserted text is the prefix, the name and the suffix; the Tag keeps the
                    ' position marker ("i" or Nothing) for whoever handles the accepted item.
                    Dim memberMI As New IntelliPromptMemberListItem(mi.Name, memberlist.ImageList.Images.IndexOfKey(imagekey), mi.Description, textbefore + mi.Name + textafter, textpost)
                    memberMI.Tag = position
                    memberlist.Add(memberMI)

                Next


                ' Matching runs on the displayed text rather than the insertion text, so quoted or
                ' bracketed insertions still filter by name. The selection is collapsed so the
                ' shown range starts from a plain caret.
                memberlist.MatchBasedOnItemPreText = False
                editor.SelectedView.Selection.Collapse()
                memberlist.Show(editor.Caret.Offset - obrw.LastWordLength, obrw.LastWord.Length)
                Return True
            Catch ex As Exception
                CLog.WriteLog("Error :" + ex.Message + Chr(13) + Chr(10) + ex.Source + Chr(13) + Chr(10) + ex.StackTrace)

            End Try

        End If

    End Function

    ''' <summary>
    ''' Builds the word before the caret by walking tokens backwards from the current token and
    ''' prepending each token's text until a whitespace token or the start of the document. Tokens
    ''' with no whitespace between them, such as "$env" and ":Pa", come back joined as one word.
    ''' </summary>
    Public Function GetCurrentWord(ByVal editor As SyntaxEditor) As String
        Dim dt As DynamicToken = editor.SelectedView.GetCurrentToken
        Dim dts As TokenStream = editor.Document.GetTokenStream(dt)
        Dim txt As String = ""
        While dts.Position > 0
            dt = dts.ReadReverse()

            If dt.IsWhitespace Then
                Exit While
            End If
            txt = editor.Document.GetTokenText(dt) + txt
        End While
        Return txt
    End Function


    ''' <summary>
    ''' Returns the image index for an item. For "property" items it treats the text as a path,
    ''' while _isNoFS is False. A relative name is combined with _currentLocation and lowercased
    ''' into a cache key, so "notes.txt" in "C:\work" becomes "c:\work\notes.txt". On first sight of
    ''' that key the shell's small icon is fetched for an existing file or folder and cached under
    ''' the key. A name that is neither sets _isNoFS, and any exception falls back to "property".
    ''' The result is -1 when the key is not in the image list.
    ''' </summary>
    Public Function GetImageIndex(ByVal imagekey As String, ByVal text As String, ByRef memberlist As IntelliPromptMemberList) As Integer
        Try
            If imagekey = "property" And Not _isNoFS Then
                Dim image As String = text.ToLower
                ' Names that already contain a slash or backslash are used as given, only
                ' lowercased.
                If Not image.Contains("\") And Not image.Contains("/") Then
                    image = Path.Combine(_currentLocation, text).ToLower
                End If
                If memberlist.ImageList.Images.IndexOfKey(image.ToLower.ToString) = -1 Then
                    Dim isfile As Boolean = False
                    If File.Exists(image) Then
                        isfile = True
                        imagekey = "file"

                    ElseIf Directory.Exists(image) Then
                        isfile = True
                        imagekey = "folder"
                    End If
                    ' If the file exists but no shell icon comes back, the key stays "file" or
                    ' "folder", so the generic image is used.
                    If isfile Then
                        Dim fi As New FileIcon(image)
                        fi.Flags = fi.Flags Or FileIcon.SHGetFileInfoConstants.SHGFI_SMALLICON
                        fi.GetInfo()
                        If fi.ShellIcon IsNot Nothing Then
                            memberlist.ImageList.Images.Add(image.ToLower.ToString, fi.ShellIcon)
                            imagekey = image.ToLower.ToString
                        End If

                    Else
                        _isNoFS = True
                    End If
                Else
                    imagekey = image.ToLower.ToString
                End If
            End If
        Catch
            imagekey = "property"
        End Try
        Return memberlist.ImageList.Images.IndexOfKey(imagekey)

    End Function

    ''' <summary>
    ''' Handles the token-driven triggers. The list is cleared only when it is hidden, so an open
    ''' list keeps its contents; at the end the list is shown when any case added items.
    ''' </summary>
    Public Sub DoTrigger2(ByRef triggername As String, ByRef editor As SyntaxEditor, ByRef memberlist As IntelliPromptMemberList)

        If Not memberlist.Visible Then
            memberlist.Clear()
        End If

        ' For "autocomplete2" when the token before the caret is a catchall token, matching
        ' commands are listed. Several matches are shown over the word, exactly one replaces the
        ' typed word directly without a list, and none does nothing; this path returns early.
        If triggername = "autocomplete2" Then
            If Not memberlist.Visible And Not editor.IntelliPrompt.CodeSnippets.IsActive Then

                Dim dt As DynamicToken = editor.SelectedView.GetCurrentToken
                Dim dts As TokenStream = editor.Document.GetTokenStream(dt)
                dt = dts.ReadReverse()
                Dim word As String = editor.Document.GetTokenText(dt)
                If dt.Key.ToLower = "catchall" Then
                    memberlist.Clear()
                    CreateMemberlistCmd(word, memberlist, editor)

                    If memberlist.Count > 1 Then
                        memberlist.Show(dt.StartOffset, word.Length)

                    Else
                        If memberlist.Count = 1 Then
                            editor.Document.ReplaceText(CType(3, DocumentModificationType), New TextRange(dt.StartOffset, dt.StartOffset + word.Length), memberlist(0).Text)

                        End If
                    End If
                    Exit Sub
                End If
            End If
        Else
            Select Case triggername

                ' Requires a NETDot token just before the caret, then walks left collecting netdot
                ' and netdomain1 texts until a netstarttoken. It also stops right after taking a
                ' netdomain2 token, and any other token key abandons the request. The collected
                ' dotted name goes to reflection.
                Case "objectmembernet"

                    Dim dts As TokenStream = editor.Document.GetTokenStream(editor.SelectedView.GetCurrentToken)
                    Dim dt As DynamicToken = dts.ReadReverse()

                    If dt.Key = "NETDot" Then
                        Dim word As String = ""
                        Dim netdomain2 As Boolean = False
                        While True
                            dt = dts.ReadReverse()

                            Select Case dt.Key.ToLower
                                Case "netdot",
                                     "netdomain1"
                                    word = editor.Document.GetTokenText(dt) + word
                                Case "netdomain2"
                                    netdomain2 = True
                                    word = editor.Document.GetTokenText(dt) + word
                                Case "netstarttoken"
                                    Exit While
                                Case Else
                                    Exit Sub
                            End Select

                            If netdomain2 Then Exit While

                        End While

                        RaiseEvent WaitCursor(True)
                        CreateNetReflection(word, memberlist)
                        RaiseEvent WaitCursor(False)
                    End If
                ' Walks left from the caret looking for a command name. ID 1 tokens are skipped,
                ' and IDs 2 or 23, the stream start or any unhandled ID end the walk. An alias (ID
                ' 15) shows its referenced command's definition, and a command (ID 14) its own
                ' definition. Exit Select only leaves the Select, so the walk goes on leftwards
                ' after info is shown.
                Case "space"
                    Dim dts As TokenStream = editor.Document.GetTokenStream(editor.SelectedView.GetCurrentToken)

                    While True
                        If dts.Position < 1 Then
                            Exit Sub
                        End If
                        Dim dt As DynamicToken = DirectCast(dts.ReadReverse(), DynamicToken)

                        Dim word As String = editor.Document.GetTokenText(dt)
                        Select Case dt.ID
                            Case 1
                                Exit Select
                            Case 2, 23
                                Exit While
                            Case 15
                                ' The word is passed as a quoted literal so that spaces or quotes
                                ' in it cannot change the command that runs.
                                Dim obj As Collection(Of PSObject) = _parent.ExecuteSilent("get-alias " + QuoteLiteral(word))

                                If obj Is Nothing Then
                                    Exit Sub
                                End If

                                If obj.Count = 0 Then
                                    Exit Sub
                                End If

                                editor.IntelliPrompt.ParameterInfo.Info.Clear()
                                Dim spl As String

                                ' The escaped definition is split at "<br />", and each non-blank
                                ' piece becomes one parameter-info entry.
                                spl = IntelliPrompt.EscapeMarkupText(obj(0).Members("ReferencedCommand").Value.Definition)

                                Dim arrs() As String = Split(spl, "<br />")

                                For Each s As String In arrs
                                    If s.Trim <> "" Then
                                        editor.IntelliPrompt.ParameterInfo.Info.Add(s)
                                    End If
                                Next
                                editor.IntelliPrompt.ParameterInfo.Show(dt.StartOffset)
                                Exit Select

                            Case 14
                                Dim obj As Collection(Of PSObject) = _parent.ExecuteSilent("get-command " + QuoteLiteral(word))

                                If obj Is Nothing Then
                                    Exit Sub
                                End If

                                If obj.Count = 0 Then
                                    Exit Sub
                                End If

                                editor.IntelliPrompt.ParameterInfo.Info.Clear()
                                Dim spl As String

                                spl = IntelliPrompt.EscapeMarkupText(obj(0).Members("Definition").Value)

                                Dim arrs() As String = Split(spl, "<br />")

                                For Each s As String In arrs
                                    If s.Trim <> "" Then
                                        editor.IntelliPrompt.ParameterInfo.Info.Add(s)
                                    End If
                                Next
                                editor.IntelliPrompt.ParameterInfo.Show(dt.StartOffset)
                                Exit Select
                            Case Else
                                Exit Sub

                        End Select
                    End While

                Case "args"

                ' Rebuilds the expression left of the caret by prepending token texts until a
                ' newline token, an ID 2 or ID 1 token, or the stream start. ID 21 and 13 tokens
                ' are kept only after something has been collected, so one sitting directly before
                ' the caret is dropped. The text is then run through get-member.
                Case "objectmember"
                    Dim dts As TokenStream = editor.Document.GetTokenStream(editor.SelectedView.GetCurrentToken)
                    Dim txt As String = ""

                    While dts.Position >= 1
                        Dim dt As DynamicToken = DirectCast(dts.ReadReverse(), DynamicToken)
                        Dim word As String = editor.Document.GetTokenText(dt)
                        If word = vbLf Then
                            Exit While
                        End If

                        Select Case dt.ID
                            Case 21
                                If txt <> "" Then
                                    txt = word + txt
                                End If
                            Case 13
                                If txt <> "" Then
                                    txt = word + txt
                                End If
                            Case 11, 12, 17
                                txt = word + txt
                            Case 9, 10
                                txt = word + txt
                            Case 24
                                txt = word + txt
                            Case 2
                                Exit While
                            Case 1
                                Exit While
                            Case Else
                                txt = word + txt
                        End Select
                    End While
                    ShowContextObject(txt, memberlist, editor)

                ' Expects an "Infrastruct" token just before the current token. It then takes an
                ' optional indexer of exactly three tokens read backwards ("]", the index, "["),
                ' then requires a "Variables" token. For example, "arr" with "[0]" gives word
                ' "arr[0]", whose members are listed through ShowContextVariable.
                Case "altes"
                    Dim tokenstart As Long = editor.SelectedView.GetCurrentToken.StartOffset


                    Dim dts As TokenStream = editor.Document.GetTokenStream(editor.Document.Tokens.IndexOf(tokenstart))

                    Dim dt As DynamicToken = dts.ReadReverse()

                    Dim word As String


                    If dt.Key <> "Infrastruct" Then
                        Exit Select
                    End If

                    word = ""
                    dt = dts.ReadReverse
                    If editor.Document.GetTokenText(dt) = "]" Then
                        word = editor.Document.GetTokenText(dt) + word
                        dt = dts.ReadReverse
                        word = editor.Document.GetTokenText(dt) + word
                        dt = dts.ReadReverse
                        word = editor.Document.GetTokenText(dt) + word
                        dt = dts.ReadReverse
                    End If


                    If dt.Key <> "Variables" Then
                        Exit Select
                    End If

                    word = editor.Document.GetTokenText(dt) + word

                    ShowContextVariable(word, memberlist, editor)

            End Select
        End If

        If memberlist.Count > 0 Then
            memberlist.Show()
        End If

    End Sub

    ''' <summary>
    ''' Lists the members of a variable by running get-member on "$" plus varname, so varname is
    ''' passed without the dollar sign. Each member type gets a fixed image index and a description
    ''' prefixed with its type name; member types not listed, such as events, are skipped. A Nothing
    ''' result leaves the list untouched.
    ''' </summary>
    Public Sub ShowContextVariable(ByVal varname As String, ByRef memberlist As IntelliPromptMemberList, ByRef editor As SyntaxEditor)

        Dim oblist As Collection(Of PSObject) = _parent.ExecuteSilent("get-member -input $" + varname)

        If oblist Is Nothing Then
            Return
        End If

        memberlist.Clear()
        Dim definition As String
        For Each ob As PSObject In oblist
            definition = IntelliPrompt.EscapeMarkupText(ob.Members("Definition").Value.ToString)
            Select Case ob.Members("membertype").Value
                Case PSMemberTypes.Method
                    memberlist.Add(New IntelliPromptMemberListItem(ob.Members("Name").Value.ToString, 15, definition))

                Case PSMemberTypes.Property
                    memberlist.Add(New IntelliPromptMemberListItem(ob.Members("Name").Value.ToString, 19, definition))

                Case PSMemberTypes.ParameterizedProperty
                    memberlist.Add(New IntelliPromptMemberListItem(ob.Members("Name").Value.ToString, 51, "ParameterizedProperty: " + definition))

                Case PSMemberTypes.AliasProperty
                    memberlist.Add(New IntelliPromptMemberListItem(ob.Members("Name").Value.ToString, 51, "AliasProperty: " + definition))
                Case PSMemberTypes.PropertySet
                    memberlist.Add(New IntelliPromptMemberListItem(ob.Members("Name").Value.ToString, 51, "PropertySet: " + definition))
                Case PSMemberTypes.ScriptProperty
                    memberlist.Add(New IntelliPromptMemberListItem(ob.Members("Name").Value.ToString, Globals.imageindex, "ScriptProperty: " + definition))
                Case PSMemberTypes.NoteProperty
                    memberlist.Add(New IntelliPromptMemberListItem(ob.Members("Name").Value.ToString, 51, "NoteProperty: " + definition))

            End Select

        Next

    End Sub

    ''' <summary>
    ''' Adds each root key of HKEY_CLASSES_ROOT that has a CLSID subkey, using the key name as item
    ''' text. The list is not cleared first, and each probed subkey is closed right away.
    ''' </summary>
    Public Sub DoCOMList(ByRef memberlist As IntelliPromptMemberList)
        Dim key As RegistryKey
        Dim subkey As RegistryKey
        Dim sKey As String

        RaiseEvent WaitCursor(True)
        key = Registry.ClassesRoot.OpenSubKey("", False)

        For Each subkeyname As String In key.GetSubKeyNames
            sKey = subkeyname
            subkey = Registry.ClassesRoot.OpenSubKey(sKey & "\CLSID", False)
            If Not subkey Is Nothing Then
                subkey.Close()
                memberlist.Add(New IntelliPromptMemberListItem(sKey, 26))
            End If
        Next
        key.Close()
        RaiseEvent WaitCursor(False)
    End Sub


    ''' <summary>
    ''' Fills the list from loaded assemblies. If fullname is a type in any loaded assembly
    ''' (case-sensitive lookup that returns Nothing instead of throwing), the first match's members
    ''' are added. Otherwise fullname is treated as a namespace and its child namespaces and types
    ''' are added. An empty fullname leaves the list as it was, uncleared.
    ''' </summary>
    Public Sub CreateNetReflection(ByVal fullname As String, ByRef memberlist As IntelliPromptMemberList)
        If fullname.Length > 0 Then
            memberlist.Clear()
            Dim assemblies As [Assembly]() = AppDomain.CurrentDomain.GetAssemblies
            Dim ct As Type
            For Each assy As [Assembly] In assemblies
                ct = assy.GetType(fullname, False, False)

                If ct IsNot Nothing Then
                    memberlist.AddReflectionForTypeMembers(ct, CType(10752, IntelliPromptTypeMemberFlags))
                    Exit For
                End If
            Next


            If memberlist.Count = 0 Then

                Dim sc As New System.Collections.Specialized.StringCollection
                sc.Add(fullname)
                ' One flags entry per assembly, each with the same flags, as the
                ' namespace-and-type reflection call takes an array parallel to the assemblies.
                Dim nt(assemblies.Length - 1) As IntelliPromptNamespaceAndTypeFlags
                For i As Integer = 0 To nt.Length - 1
                    nt(i) = CType(515, IntelliPromptNamespaceAndTypeFlags)
                Next
                memberlist.AddReflectionForAssemblyNamespacesAndTypes(assemblies, nt, sc, Nothing, False)

                ' Rewrites descriptions: items with image index 22 are captioned as namespaces
                ' from their Tag, and Type tags are labelled by kind. IsEnum is tested before
                ' IsValueType because enums are value types too and would otherwise be captioned
                ' as structs.
                For Each miBase As IntelliPromptMemberListItem In memberlist
                    If miBase.ImageIndex = 22 Then
                        miBase.Description = String.Format("namespace <b>{0}</b>", miBase.Tag.ToString)
                    ElseIf TypeOf miBase.Tag Is Type Then
                        ' Let's tweak the type description here
                        Dim t As Type = DirectCast(miBase.Tag, Type)
                        If t.IsEnum Then
                            miBase.Description = String.Format("enum <b>{0}</b>", t.FullName)
                        ElseIf t.IsInterface Then
                            miBase.Description = String.Format("interface <b>{0}</b>", t.FullName)
                        ElseIf t.IsValueType Then
                            miBase.Description = String.Format("struct <b>{0}</b>", t.FullName)
                        ElseIf t.IsSubclassOf(Type.GetType("System.Delegate")) Then
                            miBase.Description = String.Format("delegate <b>{0}</b>", t.FullName)
                        Else
                            miBase.Description = String.Format("class <b>{0}</b>", t.FullName)
                        End If
                    End If
                Next
            End If
        End If

    End Sub


    ''' <summary>
    ''' Skips the token just before the caret, then walks left prepending the text of ID 16, 17 and
    ''' 21 tokens until a token in the stop set. Tokens with any other ID are passed over without
    ''' being added. The dotted name collected is reflected and the list is shown when non-empty.
    ''' </summary>
    Public Sub ContextDotNet(ByRef editor As SyntaxEditor, ByRef memberlist As IntelliPromptMemberList)

        Dim dts As TokenStream = editor.Document.GetTokenStream(editor.SelectedView.GetCurrentToken)
        Dim dt As DynamicToken = dts.ReadReverse()
        Dim txt As String = ""

        While True

            dt = dts.ReadReverse()
            Select Case dt.ID
                Case 16, 17, 21
                    txt = editor.Document.GetTokenText(dt) + txt
                Case 1 To 15, 18, 22 To 28
                    Exit While
            End Select
        End While

        RaiseEvent WaitCursor(True)
        CreateNetReflection(txt, memberlist)
        RaiseEvent WaitCursor(False)

        If memberlist.Count > 0 Then
            memberlist.Show()
        End If

    End Sub

    ''' <summary>
    ''' Collects the ID 16 and 17 token texts left of the caret into a prefix and abandons on any ID
    ''' outside the stop set. It then adds each HKEY_CLASSES_ROOT key that starts with the prefix
    ''' (ignoring case) and is longer than it. The text after the prefix and one more character is
    ''' used, so prefix "Scripting" and key "Scripting.FileSystemObject" give "FileSystemObject".
    ''' </summary>
    Public Sub ContextCOM(ByRef editor As SyntaxEditor, ByRef memberlist As IntelliPromptMemberList)

        Dim dts As TokenStream = editor.Document.GetTokenStream(editor.SelectedView.GetCurrentToken)
        Dim dt As DynamicToken = dts.ReadReverse()
        Dim word As String = ""

        While True
            dt = dts.ReadReverse()
            Select Case dt.ID
                Case 16, 17
                    word = editor.Document.GetTokenText(dt) + word
                Case 1 To 15, 18, 22 To 28
                    Exit While
                Case Else
                    Exit Sub
            End Select
        End While
        Dim key As RegistryKey
        Dim sKey As String

        RaiseEvent WaitCursor(True)
        key = Registry.ClassesRoot.OpenSubKey("", False)

        For Each subkeyname As String In key.GetSubKeyNames
            sKey = subkeyname
            ' Keys no longer than the prefix are skipped, which also keeps the Substring below
            ' inside the string.
            If Not sKey.ToLower.StartsWith(word.ToLower) OrElse sKey.Length <= word.Length Then
                Continue For
            End If
            memberlist.Add(New IntelliPromptMemberListItem(sKey.Substring((word.Length + 1)), 26))
        Next
        key.Close()
        RaiseEvent WaitCursor(False)


        If memberlist.Count > 0 Then
            memberlist.Show()
        End If

    End Sub

    ''' <summary>
    ''' Lists commands whose names start with word by running get-command with a quoted "word*"
    ''' pattern; an empty word lists all commands, and "Get-Ch" runs get-command 'Get-Ch*'. Aliases
    ''' get a description with their target and its escaped definition. Applications are skipped,
    ''' and command types with no case here are not added. The list is not cleared first.
    ''' </summary>
    Public Sub CreateMemberlistCmd(ByVal word As String, ByRef memberlist As IntelliPromptMemberList, ByRef editor As SyntaxEditor)
        Dim commandtext As String
        If word = "" Then
            commandtext = "get-command"
        Else
            commandtext = "get-command " + QuoteLiteral(word + "*")
        End If
        Dim allHelp As String = ""


        Dim oblist As Collection(Of PSObject) = _parent.ExecuteSilent(commandtext)

        If oblist IsNot Nothing Then
            For Each ob As PSObject In oblist
                Select Case ob.Members("CommandType").Value.ToString.ToLower
                    Case "alias"
                        allHelp = "Alias: <b>" & ob.Members("Definition").Value.ToString + "</b><br/>" + IntelliPrompt.EscapeMarkupText(ob.Members("ResolvedCommand").Value.Definition)

                        memberlist.Add(New IntelliPromptMemberListItem(ob.Members("Name").Value.ToString, 21, allHelp))
                    Case "function"
                        memberlist.Add(New IntelliPromptMemberListItem(ob.Members("Name").Value.ToString, 19))

                    Case "workflow"
                        memberlist.Add(New IntelliPromptMemberListItem(ob.Members("Name").Value.ToString, 19))

                    Case "cmdlet"
                        memberlist.Add(New IntelliPromptMemberListItem(ob.Members("Name").Value.ToString, 15))
                    Case "application"
                        Continue For
                    Case "configuration"
                        memberlist.Add(New IntelliPromptMemberListItem(ob.Members("Name").Value.ToString, 19))

                End Select
            Next
        End If


    End Sub
    ''' <summary>
    ''' Like ShowContextVariable, but varname is used verbatim as the get-member input, so it can be
    ''' any expression text. Members without a Definition get an empty description, members without
    ''' a membertype are skipped, and every item uses image index 0.
    ''' </summary>
    Public Sub ShowContextObject(ByVal varname As String, ByRef memberlist As IntelliPromptMemberList, ByRef editor As SyntaxEditor)

        Dim oblist As Collection(Of PSObject) = _parent.ExecuteSilent("get-member -input " + varname)

        If oblist Is Nothing Then
            Return
        End If

        memberlist.Clear()
        Dim definition As String

        For Each ob As PSObject In oblist

            definition = ""

            If ob.Members("Definition") Is Nothing Then
                definition = ""
            Else
                definition = IntelliPrompt.EscapeMarkupText(ob.Members("Definition").Value.ToString)
            End If

            If ob.Members("membertype") IsNot Nothing Then
                Select Case ob.Members("membertype").Value
                    Case PSMemberTypes.Method
                        memberlist.Add(New IntelliPromptMemberListItem(ob.Members("Name").Value.ToString, 0, definition))

                    Case PSMemberTypes.Property
                        memberlist.Add(New IntelliPromptMemberListItem(ob.Members("Name").Value.ToString, 0, definition))

                    Case PSMemberTypes.ParameterizedProperty
                        memberlist.Add(New IntelliPromptMemberListItem(ob.Members("Name").Value.ToString, 0, "ParameterizedProperty: " + definition))

                    Case PSMemberTypes.AliasProperty
                        memberlist.Add(New IntelliPromptMemberListItem(ob.Members("Name").Value.ToString, 0, "AliasProperty: " + definition))
                    Case PSMemberTypes.PropertySet
                        memberlist.Add(New IntelliPromptMemberListItem(ob.Members("Name").Value.ToString, 0, "PropertySet: " + definition))
                    Case PSMemberTypes.ScriptProperty
                        memberlist.Add(New IntelliPromptMemberListItem(ob.Members("Name").Value.ToString, 0, "ScriptProperty: " + definition))
                    Case PSMemberTypes.NoteProperty
                        memberlist.Add(New IntelliPromptMemberListItem(ob.Members("Name").Value.ToString, 0, "NoteProperty: " + definition))

                End Select
            End If
        Next

    End Sub

    ''' <summary>
    ''' True when the text holds a member access ".", a static access "::" or a closing bracket;
    ''' otherwise End Function is reached and the result is the default False. For example, "$a.b"
    ''' gives True and "-Path" gives False.
    ''' </summary>
    Private Function IsComplex(ByVal c As String) As Boolean

        If c.Contains(".") Then Return True
        If c.Contains("::") Then Return True
        If c.Contains("]") Then Return True


    End Function

    ''' <summary>
    ''' Wraps a value in single quotes for a PowerShell command line and doubles the ASCII
    ''' apostrophe and the typographic single quotes U+2018 to U+201B, each of which PowerShell
    ''' treats as a single quote. For example, "it's" becomes "'it''s'".
    ''' </summary>
    Private Shared Function QuoteLiteral(ByVal value As String) As String
        Return "'" + Regex.Replace(value, "['\u2018\u2019\u201A\u201B]", "$0$0") + "'"
    End Function

    ''' <summary>
    ''' True when the parser returns Nothing or an empty error collection, False as soon as it
    ''' reports at least one parse error.
    ''' </summary>
    Friend Function CodeComplete(ByVal code As String) As Boolean
        Dim errs As Collection(Of PSParseError) = PSP.Components.CodeExpansion.Parser.ParseCode(code)
        If errs Is Nothing Then
            Return True
        End If

        If errs.Count > 0 Then

            Return False
        End If

        Return True

    End Function


#End Region
End Class
End Namespace
