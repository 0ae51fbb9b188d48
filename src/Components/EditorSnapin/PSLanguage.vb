' Provides PowerShell editing support for an Actipro SyntaxEditor: DefineLanguage builds a dynamic
' lexer once, caches it in Globals.syntaxlanguage, and sets the highlighting styles, token IDs and
' key-press triggers the rest of the class relies on. A trigger's name is passed to DoTrigger or
' DoTrigger2. These read the text before the caret or walk the token stream backwards, matching on
' the token IDs and keys the lexer assigns. They then query the PowerShell host held in _parent
' and fill the supplied IntelliPromptMemberList or parameter-info tooltip. DoTrigger resets
' _isNoFS and refreshes _currentLocation, both of which GetImageIndex reads, so path-relative icon
' lookups depend on a preceding DoTrigger call. Slow lookups are bracketed by WaitCursor(True) and
' WaitCursor(False) events.
Imports System.Collections.ObjectModel
Imports System.Reflection
Imports System.IO
Imports System.Management.Automation
Imports DevComponents.DotNetBar
Imports ActiproSoftware.ComponentModel
Imports ActiproSoftware.SyntaxEditor
Imports ActiproSoftware.SyntaxEditor.Addons.Dynamic
Imports PSP.Components.CodeExpansion
Imports TracerX
Imports PSP.Components.PlusHost

Namespace Components.EditorSnapin
	Friend Class PSLanguage

		''' <summary>
		''' Reset to False at the start of every DoTrigger call. GetImageIndex sets it to True the
		''' first time a "property" text resolves to neither an existing file nor a folder; from
		''' then on GetImageIndex skips all path probing and icon extraction until the next
		''' DoTrigger, so one miss turns off file icons for the rest of that round.
		''' </summary>
		Private _isNoFS As Boolean = False
		''' <summary>
		''' Output of get-location in the host, refreshed by every DoTrigger call that gets past
		''' host acquisition and the visible-list check. GetImageIndex joins relative item texts
		''' onto it with Path.Combine; it stays empty until the first such call.
		''' </summary>
		Private _currentLocation As String = ""
		''' <summary>
		''' Host that runs PowerShell commands silently and builds completion results; every query
		''' in this class goes through it. DoTrigger returns False when it is Nothing, while the
		''' other methods dereference it directly, so they need a host passed to the constructor.
		''' </summary>
		Private _parent As PSPlusApp

		''' <summary>
		''' Only stores the host; the lexer is built separately by DefineLanguage and no command
		''' runs here.
		''' </summary>
		Sub New(ByVal mainapp As PSPlusApp)
			_parent = mainapp
		End Sub

		''' <summary>
		''' Fills memberlist with every parameter name of the command in pi, merged across all its
		''' parameter sets. A SortedList keyed by name both drops duplicates and yields the names in
		''' sorted order; each item gets image index 11 and the parameter's HelpMessage as
		''' description. Items are appended to whatever the list already holds, so callers clear it
		''' first when needed, as DoTrigger2 does when the list is hidden.
		''' </summary>
		Public Sub DoCmdletOptions(ByRef pi As ParseInfo, ByRef memberlist As IntelliPromptMemberList)
            RaiseEvent WaitCursor(True)
            Dim options As New SortedList
			Dim parameterinfo As String
			' DirectCast requires pi.CommandInfo to be a CmdletInfo. ParseFromPosition fills it
			' with TryCast, so it is either a CmdletInfo or Nothing, and DoTrigger2 exits before
			' calling here when it is Nothing.
			For Each objParamSet As CommandParameterSetInfo In DirectCast(pi.CommandInfo, CmdletInfo).ParameterSets
				For Each objParam As CommandParameterInfo In objParamSet.Parameters
					' A parameter that appears in several sets is added once, with the HelpMessage
					' of the first set that lists it; later sets cannot overwrite it.
					If Not options.ContainsKey(objParam.Name) Then
						options.Add(objParam.Name, objParam.HelpMessage)
					End If
				Next
			Next

			For Each strkey As String In options.Keys
				parameterinfo = ""
				' When HelpMessage is Nothing the item gets an empty description instead of a null
				' one.
				If options(strkey) IsNot Nothing Then
					parameterinfo = options(strkey).ToString
				End If
				memberlist.Add(New IntelliPromptMemberListItem(strkey, 11, parameterinfo))
			Next
            RaiseEvent WaitCursor(False)
        End Sub

		''' <summary>
		''' Has the shape of a MemberFilter delegate (MemberInfo, Object) returning Boolean, so it
		''' can be passed to Type.FindMembers. It compares the member name with objSearch.ToString
		''' exactly and case-sensitively: a member named "Length" matches "Length" but not "length".
		''' A Nothing objSearch throws when ToString is called on it.
		''' </summary>
		Public Shared Function DelegateToSearchCriteria(ByVal objMemberInfo As MemberInfo, ByVal objSearch As Object) As Boolean
			If (objMemberInfo.Name.ToString = objSearch.ToString) Then
				Return True
			End If
			Return False
		End Function

		''' <summary>
		''' Main completion entry point. It rebuilds the text before the caret, joining
		''' backtick-continued lines, asks the host's GetContextMenu for candidates for the given
		''' trigger, and shows them in memberlist, returning True only when a list was shown.
		''' quoteText is an output: cleared on entry and set to a single quote when a file-style
		''' item had a trailing quote removed, so the caller can add the quote itself. triggername,
		''' editor and memberlist are ByRef but never reassigned.
		''' </summary>
		Public Function DoTrigger(ByRef triggername As String, ByRef editor As SyntaxEditor, ByRef memberlist As IntelliPromptMemberList, ByVal specialchar As String, ByRef quoteText As String) As Boolean
			Dim obj As Object = Nothing
			Dim currentword2 As String = ""
			Dim isnetmember As Boolean = False
			' Each completion round starts with filesystem probing enabled again for
			' GetImageIndex.
			_isNoFS = False

            quoteText = ""
            ' No host, or a host that cannot be acquired, ends the call with False before the
            ' editor is touched; quoteText has already been cleared by then.
            If _parent IsNot Nothing Then
                If Not _parent.AcquireHost() Then
                    Return False
                End If
            Else
                Return False
            End If

            ' An open parameter-info tooltip is closed before any new list is computed, even when
            ' the call later returns False.
            If editor.IntelliPrompt.ParameterInfo.Visible Then
				editor.IntelliPrompt.ParameterInfo.Hide()
			End If
			' A new list is only built when no member list is open and no code-snippet session is
			' active; otherwise the whole block is skipped, the open list is left as it is, and
			' the method returns False.
			If Not (memberlist.Visible Or editor.IntelliPrompt.CodeSnippets.IsActive) Then
				memberlist.Clear()
				' offset is the caret's column in the current line and line is the text before the
				' caret. Example: current line "Get-Item C:\x | sort" with the caret right after x
				' gives offset 13 and line "Get-Item C:\x".
				Dim offset As Integer = editor.Caret.Offset - editor.SelectedView.CurrentDocumentLine.StartOffset
				currentword2 = ""
				Dim line As String = editor.SelectedView.CurrentDocumentLine.Text.Substring(0, offset)
				Dim trailingChars As String = ""
				' Text after the caret, cut at the first pipe, semicolon or equals sign, goes to
				' GetContextMenu as trailingChars. In the example above the remainder " | sort"
				' splits into " " and " sort", so trailingChars is one space. Regex.Split always
				' returns at least one element, so res(0) exists; with the caret at the end of the
				' line the block is skipped and trailingChars stays empty.
				If editor.SelectedView.CurrentDocumentLine.Text.Length > offset Then
					Dim res() As String = System.Text.RegularExpressions.Regex.Split(editor.SelectedView.CurrentDocumentLine.Text.Substring(offset), "[|;=]")
					If res.Length > 0 Then
						trailingChars = res(0)
					End If
				End If
				' Tabs are widened to four spaces only in the text before the caret, and before
				' continuation lines are prepended, so tabs inside those earlier lines are kept.
				line = line.Replace(vbTab, "    ")
				Dim previousline As String
				' add the previous lines if the line was wrapped with a backtick
				For i As Integer = editor.Caret.DocumentPosition.Line - 1 To 0 Step -1
					previousline = editor.Document.Lines(i).Text.Trim()
					If previousline.EndsWith("`") Then
						line = previousline.Substring(0, previousline.Length - 1) & line
					Else
						Exit For
					End If
				Next
				currentword2 = ""
				' Runs get-location through the host on every trigger; the result feeds
				' GetImageIndex's resolution of relative names.
				_currentLocation = _parent.ExecuteSilentReturnString("get-location")
				Dim currentword As String = ""
				' Each "./" pair becomes ".\" anywhere in the line while other forward slashes
				' stay, so "./scripts/a" becomes ".\scripts/a".
				If line.Contains("./") Then
					line = line.Replace("./", ".\")
				End If


				' Maps the trigger name to the separator passed to GetContextMenu: "$" for var,
				' "-" for autocomplete2, "." for objectmember, and a tab for objectmembernet,
				' altes, tab and statics; specialchar is appended to the before-caret text in
				' every call. autocomplete, space, args and filepath have empty branches, so obj
				' stays Nothing and the method returns False; any other name shows a message box
				' and also returns False.
				Select Case triggername
					Case "autocomplete"
					Case "var"
						obj = _parent.GetContextMenu(line & specialchar, trailingChars, "$", currentword, isnetmember, True, currentword2)
					Case "autocomplete2"
						obj = _parent.GetContextMenu(line & specialchar, trailingChars, "-", currentword, isnetmember, True, currentword2)
					Case "objectmembernet"
						obj = _parent.GetContextMenu(line & specialchar, trailingChars, vbTab, currentword, isnetmember, True, currentword2)
					Case "altes"
						obj = _parent.GetContextMenu(line & specialchar, trailingChars, vbTab, currentword, isnetmember, True, currentword2)
					Case "space"
					Case "tab", "statics"
						obj = _parent.GetContextMenu(line & specialchar, trailingChars, vbTab, currentword, isnetmember, True, currentword2)
					Case "args"
					Case "objectmember"
						obj = _parent.GetContextMenu(line & specialchar, trailingChars, ".", currentword, isnetmember, True, currentword2)
					Case "filepath"
					Case Else
						MessageBoxEx.Show("Triggername """ & triggername & """ is unknown.")
						obj = Nothing
				End Select
				If obj Is Nothing Then
					Return False
				End If
				' Matching ignores letter case, and '$' is added to the characters accepted while
				' the list is open, so a variable name with its dollar sign can be typed while the
				' list filters.
				memberlist.CaseSensitiveMatch = False
				memberlist.AllowedCharacters.Add("$"c) ' variables with a dollar sign in the beginning
				Dim ismember As Boolean
				' GetContextMenu returns one of two shapes. A Dictionary of IntellisenseItem is
				' handled entirely in this block, which returns True or False on every path; any
				' other result is treated as an ISenseResultWrapper further down.
				If TypeOf (obj) Is Dictionary(Of String, IntellisenseItem) Then
					Dim value As String
					Dim atstart As Integer = 0
					Dim varlength As Integer = 0
					If currentword.StartsWith("$") Then
						atstart = currentword.LastIndexOfAny(".".ToCharArray)
						atstart += 1 'relative to currentword
						If atstart > 0 Then
							varlength = currentword.Length - atstart + 1
						End If
					Else
						varlength = currentword.Length + 1
					End If

					' currentword2 is cut to the part after its last space, pipe, closing
					' parenthesis or tab. Example: "Get-Item C:\Win" has its last space at index
					' 8, so currentword2 becomes "C:\Win", length 6.
					Dim lastoperator As Integer = currentword2.LastIndexOfAny(" |)" & vbTab)
					If lastoperator > -1 Then
						' add one because we don't want to include the operator
						If currentword2.Length > lastoperator Then
							currentword2 = currentword2.Substring(lastoperator + 1)
						Else
							' if at end return empty
							currentword2 = currentword2.Substring(lastoperator)
						End If
					End If
					' newindex is the number of characters before the caret that the chosen item
					' will replace; it starts at the length of currentword and is adjusted by the
					' loop and the checks after it.
					Dim newindex As Integer = currentword.Length

					ismember = False
					' Each item becomes a list entry according to its ImageKey. Methods insert
					' their Processed text plus "(" and put ")" after the caret; classes,
					' properties, namespaces, functions, aliases and cmdlets insert Processed;
					' plain arguments and every other key insert Unprocessed and set ismember,
					' which changes how newindex is computed after the loop.
					For Each item As IntellisenseItem In obj.Values
						value = item.Processed
						Select Case item.ImageKey.ToLower
							Case "argument"
								' An argument of the form "name<tab>description" is split on the
								' tab: the first part is shown and inserted, the second becomes
								' the description, and text after a second tab is dropped.
								If value.Contains(vbTab) Then
									Dim res() As String = value.Split(vbTab)
									Dim itm As New IntelliPromptMemberListItem(res(0), memberlist.ImageList.Images.IndexOfKey("argument"))
									itm.Description = res(1)
									memberlist.Add(itm)
								Else
									' A plain argument replaces nothing by default (newindex 0),
									' so its Unprocessed text is inserted at the caret; the check
									' after the loop restores a whole-word replacement when
									' currentword starts with "-".
									memberlist.Add(New IntelliPromptMemberListItem(value, memberlist.ImageList.Images.IndexOfKey("argument"), "", item.Unprocessed, ""))
									newindex = 0
									ismember = True
								End If
							Case "method"
								memberlist.Add(New IntelliPromptMemberListItem(value, memberlist.ImageList.Images.IndexOfKey(item.ImageKey), "", item.Processed & "(", ")"))
							Case "class"
								memberlist.Add(New IntelliPromptMemberListItem(value, memberlist.ImageList.Images.IndexOfKey(item.ImageKey), "", item.Processed, ""))
							Case "property", "namespace", "function", "alias", "cmdlet"
								memberlist.Add(New IntelliPromptMemberListItem(value, memberlist.ImageList.Images.IndexOfKey(item.ImageKey), "", item.Processed, ""))
							Case Else
								' if spacefile then add '
								If item.isSpaceFile Then
									' File names marked as containing spaces get an opening double
									' quote prepended to the inserted text.
									item.Unprocessed = """" & item.Unprocessed
								End If
								' for variables check if file quotes have been inserted
								' if so add the quotes and remove them from the list
								If item.Unprocessed.EndsWith("""") Or item.Unprocessed.EndsWith("'") Then
									item.Unprocessed = item.Unprocessed.Substring(0, item.Unprocessed.Length - 1)
									quoteText = "'"
								End If

								memberlist.Add(New IntelliPromptMemberListItem(value, memberlist.ImageList.Images.IndexOfKey(item.ImageKey), "", item.Unprocessed, ""))
								ismember = True
						End Select

					Next

					' Without member-style items the replaced length is the part of currentword
					' after its last '.', ':', '\', '|' or ';', or else the length of
					' currentword2. Example: currentword "[System.IO.Fi" has its last separator at
					' index 10, so newindex = 13 - 10 - 1 = 2 and only "Fi" is replaced. A
					' separator at index 0 is ignored because ixstart must be above 0.
					If Not ismember Then
						newindex = currentword2.Length
						Dim seps() As Char = {"."c, ":"c, "\"c, "|"c, ";"c}
						Dim ixstart As Integer = currentword.LastIndexOfAny(seps)
						If ixstart > 0 Then
							newindex = currentword.Length - ixstart - 1
						End If
					ElseIf currentword.StartsWith("-") Then
						newindex = currentword.Length
					End If
					' Nothing was added: the list stays hidden and the caller gets False.
					If memberlist.Count = 0 Then
						Return False
					End If

					Dim token As ActiproSoftware.SyntaxEditor.Addons.Dynamic.DynamicToken
					Dim tokens As ActiproSoftware.SyntaxEditor.TokenStream
					tokens = editor.Document.GetTokenStream(editor.SelectedView.GetCurrentToken())

					token = DirectCast(tokens.ReadReverse(), ActiproSoftware.SyntaxEditor.Addons.Dynamic.DynamicToken)

					' Every branch opens the list at the caret minus newindex over newindex
					' characters, so those characters are matched and then replaced. Example:
					' caret at 100 and newindex 2 open the list over offsets 98 to 100; newindex 0
					' opens it at the caret and replaces nothing.
					If newindex > 0 Then
						If Not IsComplex(currentword) Then
							memberlist.Show(editor.Caret.Offset - newindex, newindex)
						Else
							memberlist.Show(editor.Caret.Offset - newindex, newindex)
						End If
					Else
						memberlist.Show(editor.Caret.Offset - newindex, newindex)
					End If

					Return True
				End If
				' ISenseResultWrapper path. Here double quotes are also accepted while the list is
				' open, so quoted paths keep filtering.
				memberlist.CaseSensitiveMatch = False
				memberlist.AllowedCharacters.Add("$"c) ' variables with a dollar sign in the beginning
				memberlist.AllowedCharacters.Add(""""c)
				' advancedResult is cleared, and advancedResultFuncDef is taken and cleared before
				' use, so a function definition left by the host is shown as a parameter tooltip
				' exactly once, even if building the list fails below.
				PlusHost.main.advancedResult = Nothing
				Dim funcDef As FuncDef = Nothing

				' check if function definition is returned
				If PlusHost.main.advancedResultFuncDef IsNot Nothing Then
					funcDef = PlusHost.main.advancedResultFuncDef
					PlusHost.main.advancedResultFuncDef = Nothing
					ShowFuncDef(funcDef, editor, line)
				End If
				Try


					' If obj is neither shape, DirectCast throws; the Catch below logs it and the
					' method ends with False. Any FuncDef tooltip above has already been shown by
					' then.
					Dim cm As ISenseResultWrapper = DirectCast(obj, ISenseResultWrapper)
					For Each item As ISenseListEntry In obj.Entries
						Dim unprocessedcmd As String = ""
						Dim characterAfterCommand As String = ""
						Dim helptips As String = ""
						Dim imageindex As String = Nothing
						Dim imagename As String = ""
						' Maps the completion kind to an image key in memberlist.ImageList; a VB
						' Select never falls through, so the Namespace and Method branches behave
						' like the others without Exit Select. Only methods set imageindex, to
						' "i", which ends up in the item's Tag; every other kind leaves Tag
						' Nothing.
						Select Case item.Kind
							Case CompletionResultType.ProviderContainer
								imagename = "folder"
								Exit Select
							Case CompletionResultType.ProviderItem
								imagename = "file"
								Exit Select
							Case CompletionResultType.Command
								imagename = "cmdlet"
								Exit Select
							Case CompletionResultType.Type
								imagename = "class"
                                Exit Select
                            Case CompletionResultType.Namespace
                                imagename = "namespace"
                            Case CompletionResultType.Method
                                imagename = "method"
                                characterAfterCommand = "("
                                imageindex = "i"
                            Case CompletionResultType.Property, CompletionResultType.Variable
                                imagename = "property"
                                Exit Select
                            Case CompletionResultType.ParameterName, CompletionResultType.ParameterValue
                                imagename = "enum"
                                Exit Select
                            Case Else
                                imagename = "blank"
                                Exit Select
                        End Select
                        ' add the links to the online documentation
                        If item.MSDN <> "" Then
                            ' When a documentation reference is present, two links are appended to
                            ' the description markup: one with the "msdn:" scheme and one with
                            ' "search:", or "searchStatic:" for static members, both targeting the
                            ' reference plus "." plus the name. Example: reference "System.String"
                            ' with Name "Split" targets System.String.Split. References containing
                            ' "#" get no links, and item.Description is changed in place.
                            Try
                                If item.MSDN.Contains("#") Then
                                    'we do not want examples about commands
                                ElseIf item.isStatic Then
                                    item.Description = item.Description + "<br/><img src=""F1""/><a href=""msdn:" + item.MSDN + "." + item.Name + """>visit MSDN Online</a> <img src=""F1""/><a href=""searchStatic:" + item.MSDN + "." + item.Name + """>Search Internet and Get Examples</a>"
                                Else
                                    item.Description = item.Description + "<br/><img src=""F1""/><a href=""msdn:" + item.MSDN + "." + item.Name + """>visit MSDN Online</a> <img src=""F1""/><a href=""search:" + item.MSDN + "." + item.Name + """>Search Internet and Get Examples</a>"
                                End If
                            Catch ex1 As Exception
                                CLog.WriteLog("Error :" + ex1.Message + vbCrLf + ex1.Source + vbCrLf + ex1.StackTrace)
                            End Try
                        End If

						' Each entry shows item.Name, carries the possibly extended description,
						' and inserts item.Fullname with nothing placed after the caret.
						Dim itm1 As New IntelliPromptMemberListItem(item.Name, memberlist.ImageList.Images.IndexOfKey(imagename), item.Description, item.Fullname, "")
                        itm1.Tag = imageindex
						memberlist.Add(itm1)

					Next

					' After the selection is collapsed, the matching mode is chosen: on a tab
					' trigger whose last word has no '.', '$', '-' or '\', matching uses the
					' item's display text; in every other case it uses the item's inserted text,
					' the Fullname. Example: tab after "gci" matches on names, while tab after
					' "Get-Ch" matches on full names.
					editor.SelectedView.Selection.Collapse()
                    ' Match all items on Tab keypress that have length

                    If triggername.Equals("tab") And Not cm.LastWord.Contains(".") And Not cm.LastWord.Contains("$") And Not cm.LastWord.Contains("-") And Not cm.LastWord.Contains("\") Then
                        memberlist.MatchBasedOnItemPreText = False

                    Else
                        memberlist.MatchBasedOnItemPreText = True
                    End If
                    ' The wrapper supplies where the replaced word starts and how long it is, so
                    ' the list covers exactly that word.
                    memberlist.Show(cm.ReplacementIndex, cm.LastWordLength)
                    memberlist.SelectedItem = Nothing ' Currently selected item will be enlightened on select

                    Return True
				Catch ex As Exception
					' Any failure while building the list is logged with message, source and stack
					' trace; the method then falls through to return False.
					CLog.WriteLog("Error :" + ex.Message + vbCrLf + ex.Source + vbCrLf + ex.StackTrace)
				End Try
			End If
			Return False

		End Function

		''' <summary>
		''' Shows a parameter-info tooltip for a function definition returned by the host. The first
		''' entry is the quick info built by TypeLib for the definition, and one placeholder entry
		''' "1" is added per overload, so the tooltip holds 1 + Overload entries. Its valid range
		''' and show position are derived from the caret and the offsets stored in funcdef.
		''' </summary>
		Private Sub ShowFuncDef(ByVal funcdef As FuncDef, ByRef editor As SyntaxEditor, ByVal sentence As String)
			Dim pi As IntelliPromptParameterInfo = editor.IntelliPrompt.ParameterInfo
			' The tooltip is hidden and emptied first so entries from an earlier function never
			' mix with these; ')' closes it and ',' moves to the next parameter.
			pi.Hide()
			pi.Info.Clear()
			pi.SelectedIndex = 0
			pi.CloseDelimiterCharacter = ")"c
			pi.ParameterDelimiterCharacter = ","c

			pi.Context = funcdef
			pi.Info.Add(TypeLib.GetQuickInfoForFunctionDeclaration(editor, funcdef, 0, 0))

			For i As Integer = 1 To funcdef.Overload
				pi.Info.Add("1")
			Next

			pi.ParameterIndex = 20
			pi.UpdateParameterIndex()

			Dim currentline As String = editor.Document.Lines(editor.Caret.DocumentPosition.Line).Text.Substring(editor.Caret.Offset - editor.Document.Lines(editor.Caret.DocumentPosition.Line).StartOffset)

			Dim endpos As Integer = currentline.IndexOf(")")

			If endpos = -1 Then endpos = currentline.Length

			' The tooltip stays valid over LineLength characters starting InputOffset characters
			' before the caret. Example: caret 500, InputOffset 12 and LineLength 30 give the
			' range 488 to 518; the tooltip itself is anchored CaretOffset characters before the
			' caret.
			pi.ValidTextRange = New TextRange(editor.Caret.Offset - funcdef.InputOffset, editor.Caret.Offset - funcdef.InputOffset + funcdef.LineLength)

			pi.Show(editor.Caret.Offset - funcdef.CaretOffset)
			pi.UpdateParameterIndex()
		End Sub


		''' <summary>
		''' Returns the run of tokens ending at the caret's token, read backwards and joined until a
		''' whitespace token or the start of the document. Tokens are prepended as they are read, so
		''' the result keeps document order.
		''' </summary>
		Public Function GetCurrentWord(ByVal editor As SyntaxEditor) As String

			Dim token As ActiproSoftware.SyntaxEditor.Addons.Dynamic.DynamicToken
			Dim tokens As ActiproSoftware.SyntaxEditor.TokenStream
			tokens = editor.Document.GetTokenStream(editor.SelectedView.GetCurrentToken())
			Dim word As String = ""
			While tokens.Position > 0
				token = DirectCast(tokens.ReadReverse(), ActiproSoftware.SyntaxEditor.Addons.Dynamic.DynamicToken)
				If token.IsWhitespace Then
					Exit While
				End If
				word = editor.Document.GetTokenText(token) & word
			End While
			Return word
		End Function

		''' <summary>
		''' Returns an image index for a completion item. Only "property" items are probed as paths,
		''' and only while _isNoFS is False: the text is made absolute with _currentLocation unless
		''' it already contains a slash, lower-cased, and used as the image key. Example: text
		''' "Notes.txt" with location "C:\Work" gives key "c:\work\notes.txt". Other keys are looked
		''' up unchanged, and a key missing from the image list yields -1.
		''' </summary>
		Public Function GetImageIndex(ByVal imagekey As String, ByVal text As String, ByRef memberlist As IntelliPromptMemberList) As Integer
			Try
				If imagekey = "property" And Not _isNoFS Then
					Dim filepath As String = text.ToLower()
					If Not (filepath.Contains("\") Or filepath.Contains("/")) Then
						filepath = Path.Combine(_currentLocation, text).ToLower()
					End If

					' The image list doubles as an icon cache keyed by lower-cased full path, so a
					' path seen before skips the disk checks and the shell call.
					If Not memberlist.ImageList.Images.IndexOfKey(filepath.ToLower.ToString) = -1 Then
						imagekey = filepath.ToLower.ToString
					Else
						' An existing file or folder first falls back to the generic "file" or
						' "folder" image; if the shell returns a small icon it is added under the
						' path key and used instead. A path that exists as neither sets _isNoFS,
						' so later calls stop probing.
						Dim foundfile As Boolean = False
						If (File.Exists(filepath)) Then
							foundfile = True
							imagekey = "file"
						ElseIf (Directory.Exists(filepath)) Then
							foundfile = True
							imagekey = "folder"
						End If

						If foundfile Then
							Dim iconExtractor As FileIcon = New FileIcon(filepath)
							iconExtractor.Flags = iconExtractor.Flags Or FileIcon.SHGetFileInfoConstants.SHGFI_SMALLICON
							iconExtractor.GetInfo()
							If Not iconExtractor.ShellIcon Is Nothing Then
								memberlist.ImageList.Images.Add(filepath.ToLower.ToString, iconExtractor.ShellIcon)
								imagekey = filepath.ToLower.ToString
							End If
						Else
							_isNoFS = True
						End If
					End If
				End If
			Catch
				' Any exception while resolving or probing the path reverts to the plain
				' "property" image.
				imagekey = "property"
			End Try
			Return memberlist.ImageList.Images.IndexOfKey(imagekey)
		End Function

		''' <summary>
		''' Token-stream counterpart of DoTrigger. After "-" it lists cmdlet parameters or command
		''' names; after "." on a new-object line it lists COM or .NET names; other trigger names
		''' handle .NET statics, command help on space, object members and variable members. Paths
		''' that fill memberlist without showing it reach the final Show at the end, while several
		''' branches return early and skip it.
		''' </summary>
		Public Sub DoTrigger2(ByRef triggername As String, ByRef editor As SyntaxEditor, ByRef memberlist As IntelliPromptMemberList)
			' A hidden list is emptied so results from an earlier trigger are not mixed in; a
			' visible one keeps its items.
			If Not memberlist.Visible Then
				memberlist.Clear()
			End If

			' autocomplete2 fires on '-': the token just before the caret decides between
			' parameter names and command names.
			If triggername = "autocomplete2" Then
				If Not (memberlist.Visible Or editor.IntelliPrompt.CodeSnippets.IsActive) Then
					Dim token As ActiproSoftware.SyntaxEditor.Addons.Dynamic.DynamicToken

					Dim tokens As ActiproSoftware.SyntaxEditor.TokenStream
					tokens = editor.Document.GetTokenStream(editor.SelectedView.GetCurrentToken())
					' see if cmdlet
					token = DirectCast(tokens.ReadReverse(), ActiproSoftware.SyntaxEditor.Addons.Dynamic.DynamicToken)

					Dim word As String = editor.Document.GetTokenText(token)
					' A lone "-" token means a parameter is being started, so the command is found
					' by walking back with ParseFromPosition. No command name, or one that did not
					' resolve to a single cmdlet, ends the call with nothing shown.
					If word = "-" Then
						Dim pi As ParseInfo = ParseFromPosition(editor)
						If pi.Commandlet = "" OrElse pi.CommandInfo Is Nothing Then
							Exit Sub
						End If
						DoCmdletOptions(pi, memberlist)
					Else
						' A catchall token is treated as a partial command name and matching
						' commands are fetched with get-command word*. Several matches open the
						' list over the typed word; exactly one match is inserted straight at the
						' token start with no list; none falls through to the final check with an
						' empty list.
						If token.Key.ToLower = "catchall" Then
							memberlist.Clear()
							CreateMemberlistCmd(word, memberlist, editor)
							If memberlist.Count > 1 Then
								memberlist.Show(token.StartOffset, word.Length)
								Return
							ElseIf memberlist.Count = 1 Then
								editor.Document.InsertText(CType(3, DocumentModificationType), token.StartOffset, memberlist(0).Text)
								Return
							End If
						End If
					End If

				End If
			Else
				Dim pi As ParseInfo = ParseFromPosition(editor)
                ' A "." typed on a new-object line lists continuations of the name: any collected
                ' option starting with "c" selects COM ProgIDs, anything else .NET types and
                ' namespaces. Both helpers show the list themselves, hence the early Return.
                If pi.Commandlet.ToLower = "new-object" AndAlso triggername = "objectmember" Then
                    If hasOption(pi, "c") Then
                        ContextCOM(editor, memberlist)
                    Else
                        ContextDotNet(editor, memberlist)
                    End If
                    Return
                Else
                        Select Case triggername

                            Case "objectmembernet"
                                ' objectmembernet: the token before the caret must have the NETDot
                                ' key, compared case-sensitively. The loop then reads further
                                ' back, comparing lower-cased keys: it collects NETDot and
                                ' NETDomain1 tokens, stops before a NETStartToken or right after
                                ' including a NETDomain2 token, and abandons the call on any other
                                ' key. The collected dotted name goes to CreateNetReflection.
                                Dim tokens As ActiproSoftware.SyntaxEditor.TokenStream = editor.Document.GetTokenStream(editor.SelectedView.GetCurrentToken())
                                Dim token As ActiproSoftware.SyntaxEditor.Addons.Dynamic.DynamicToken = DirectCast(tokens.ReadReverse(), ActiproSoftware.SyntaxEditor.Addons.Dynamic.DynamicToken)
                                If token.Key = "NETDot" Then
                                    Dim word As String = ""
                                    Dim netclass As Boolean = False
                                    While True
                                        token = DirectCast(tokens.ReadReverse(), ActiproSoftware.SyntaxEditor.Addons.Dynamic.DynamicToken)
                                        Select Case token.Key.ToLower
                                            Case "netdot" ' dot stop
                                                word = editor.Document.GetTokenText(token) & word
                                            Case "netdomain1"
                                                word = editor.Document.GetTokenText(token) & word
                                            Case "netdomain2"
                                                word = editor.Document.GetTokenText(token) & word
                                                netclass = True
                                            Case "netstarttoken" ' [
                                                Exit While
                                            Case Else
                                                Exit Sub
                                        End Select
                                        If netclass Then
                                            Exit While
                                        End If
                                    End While
                                    RaiseEvent WaitCursor(True)
                                    CreateNetReflection(word, memberlist)
                                    RaiseEvent WaitCursor(False)
                                End If


                            Case "space"
                                ' space: with a known command, some argument text and at least one
                                ' option, new-object gets special lists. A current option starting
                                ' with "c" lists COM ProgIDs; one starting with "t" offers two
                                ' root namespace names. Exit Select skips the token walk and goes
                                ' to the final Show.
                                If pi.Commandlet <> "" AndAlso Not (pi.CurArgs = "" Or pi.Options.Count = 0) Then
                                    If pi.Commandlet.ToLower = "new-object" Then
                                        If pi.CurOption.ToLower.StartsWith("c") Then
                                            ' com object
                                            DoCOMList(memberlist)
                                            Exit Select
                                        ElseIf pi.CurOption.ToLower.StartsWith("t") Then
                                            '.net object
                                            memberlist.Add(New IntelliPromptMemberListItem("Microsoft", 22))

                                            memberlist.Add(New IntelliPromptMemberListItem("System", 22))
                                            Exit Select
                                        End If
                                    End If
                                End If
                                ' Otherwise the walk goes back token by token for help on the
                                ' current command. ID 1 tokens are skipped; ID 2 or 23 stops the
                                ' walk and moves on to the final Show. ID 15 shows the definition
                                ' of the command an alias refers to, and ID 14 the command's own
                                ' definition, one tooltip entry per non-blank piece split on "<br
                                ' />". Any other ID, a failed lookup or reaching the document
                                ' start returns without the final Show; after ID 14 or 15 the walk
                                ' continues backwards.
                                Dim tokens As ActiproSoftware.SyntaxEditor.TokenStream = editor.Document.GetTokenStream(editor.SelectedView.GetCurrentToken())
                                Dim token As ActiproSoftware.SyntaxEditor.Addons.Dynamic.DynamicToken
                                Dim word As String
                                While True
                                    If tokens.Position < 1 Then Return
                                    token = DirectCast(tokens.ReadReverse(), ActiproSoftware.SyntaxEditor.Addons.Dynamic.DynamicToken)
                                    word = editor.Document.GetTokenText(token)
                                    Select Case token.ID
                                        Case 1
                                        Case 2, 23
                                            Exit While
                                        Case 15 'command context alias
                                            Dim alias1 As Collection(Of PSObject) = _parent.ExecuteSilent("get-alias " & word)
                                            If alias1 Is Nothing OrElse alias1.Count = 0 Then
                                                Return
                                            End If
                                            editor.IntelliPrompt.ParameterInfo.Info.Clear()
                                            Dim aliasinfo As String = IntelliPrompt.EscapeMarkupText(alias1(0).Members("ReferencedCommand").Value.Definition)
                                            Dim command() As String = Split(aliasinfo, "<br />")
                                            For Each c As String In command
                                                If c.Trim() <> "" Then
                                                    editor.IntelliPrompt.ParameterInfo.Info.Add(c)
                                                End If
                                            Next

                                            editor.IntelliPrompt.ParameterInfo.Show((token.StartOffset))
                                        Case 14 ' show info about the current context command
                                            Dim command As Collection(Of PSObject) = _parent.ExecuteSilent("get-command " & word)
                                            If command Is Nothing OrElse command.Count = 0 Then
                                                Return
                                            End If
                                            editor.IntelliPrompt.ParameterInfo.Info.Clear()
                                            Dim commandinfo As String = IntelliPrompt.EscapeMarkupText(command(0).Members("Definition").Value)
                                            Dim c() As String = Split(commandinfo, "<br />")
                                            For Each cs As String In c
                                                If cs.Trim() <> "" Then
                                                    editor.IntelliPrompt.ParameterInfo.Info.Add(cs)
                                                End If
                                            Next

                                            editor.IntelliPrompt.ParameterInfo.Show((token.StartOffset))
                                        Case Else
                                            Return
                                    End Select
                                End While
                            ' args has no action of its own; only the final Count check below
                            ' applies.
                            Case "args"
                            Case "objectmember"
                                ' objectmember outside new-object: tokens before the caret are
                                ' joined into the expression whose members are wanted, stopping at
                                ' a line feed, at an ID 1 or ID 2 token, or at the document start.
                                ' ID 13 and ID 21 tokens directly before the caret are skipped
                                ' while the phrase is still empty; once something has been
                                ' collected they are kept. The phrase goes unchanged to
                                ' ShowContextObject, and the final Show displays its items.
                                Dim tokens As ActiproSoftware.SyntaxEditor.TokenStream = editor.Document.GetTokenStream(editor.SelectedView.GetCurrentToken())
                                Dim token As ActiproSoftware.SyntaxEditor.Addons.Dynamic.DynamicToken
                                Dim word As String
                                Dim phrase As String = ""
                                While tokens.Position >= 1
                                    token = DirectCast(tokens.ReadReverse(), ActiproSoftware.SyntaxEditor.Addons.Dynamic.DynamicToken)
                                    word = editor.Document.GetTokenText(token)
                                    If word = vbLf Then Exit While
                                    Select Case token.ID
                                        Case 21
                                            If phrase <> "" Then phrase = word & phrase
                                        Case 13
                                            If phrase <> "" Then phrase = word & phrase
                                        Case 11, 12, 17
                                            phrase = word & phrase
                                        Case 9, 10
                                            phrase = word & phrase
                                        Case 24
                                            phrase = word & phrase
                                        Case 2, 1
                                            ' stop at whitespace before the command or object
                                            Exit While
                                        Case Else

                                            phrase = word & phrase
                                    End Select

                                End While
                                ShowContextObject(phrase, memberlist, editor)
                            Case "altes"
                                ' altes: the token stream is rebuilt from the token at the current
                                ' token's start offset. The token before it must have the
                                ' Infrastruct key. An optional "]" and the two tokens before it
                                ' are then taken as an index, and a Variables-key token completes
                                ' the name. Example, one token per piece: "$arr", "[", "0", "]"
                                ' give word "$arr[0]". Without a Variables token nothing is
                                ' listed.
                                Dim pos As Long = editor.SelectedView.GetCurrentToken.StartOffset
                                Dim tokens As ActiproSoftware.SyntaxEditor.TokenStream = editor.Document.GetTokenStream(editor.Document.Tokens.IndexOf(CInt(pos)))
                                Dim token As ActiproSoftware.SyntaxEditor.Addons.Dynamic.DynamicToken = DirectCast(tokens.ReadReverse(), ActiproSoftware.SyntaxEditor.Addons.Dynamic.DynamicToken)

                                ' see if variable
                                If token.Key = "Infrastruct" Then
                                    Dim word As String = ""
                                    token = DirectCast(tokens.ReadReverse(), ActiproSoftware.SyntaxEditor.Addons.Dynamic.DynamicToken)
                                    If editor.Document.GetTokenText(token) = "]" Then
                                        word = editor.Document.GetTokenText(token) & word
                                        token = DirectCast(tokens.ReadReverse(), ActiproSoftware.SyntaxEditor.Addons.Dynamic.DynamicToken)
                                        word = editor.Document.GetTokenText(token) & word
                                        token = DirectCast(tokens.ReadReverse(), ActiproSoftware.SyntaxEditor.Addons.Dynamic.DynamicToken)
                                        word = editor.Document.GetTokenText(token) & word
                                        token = DirectCast(tokens.ReadReverse(), ActiproSoftware.SyntaxEditor.Addons.Dynamic.DynamicToken)
                                    End If
                                    If token.Key = "Variables" Then
                                        word = editor.Document.GetTokenText(token) & word

                                        ShowContextVariable(word, memberlist, editor)
                                    End If
                                End If
                        End Select
                End If
            End If
            ' Shows whatever the branches above collected, without an explicit replacement range.
            If memberlist.Count > 0 Then
				memberlist.Show()
			End If

		End Sub

		''' <summary>
		''' Lists members of a variable by running get-member -input with "$" prepended to varname.
		''' Each recognised member type gets its own image index and, except for methods and
		''' properties, a description prefix naming the type. Member types without a branch, such as
		''' events, are skipped. A Nothing result returns before the list is cleared, and the list
		''' is filled but not shown here.
		''' </summary>
		Public Sub ShowContextVariable(ByVal varname As String, ByRef memberlist As IntelliPromptMemberList, ByRef editor As SyntaxEditor)
			Dim members As Collection(Of PSObject) = _parent.ExecuteSilent("get-member -input $" & varname)
			If members Is Nothing Then
				Return
			End If
			memberlist.Clear()
			Dim info As String
			For Each member As PSObject In members
				info = IntelliPrompt.EscapeMarkupText(member.Members("Definition").Value.ToString())
				' The Select compares the boxed membertype value with single PSMemberTypes values,
				' so only an exact match selects a branch.
				Select Case member.Members("membertype").Value
					Case PSMemberTypes.Method '64
						memberlist.Add(New IntelliPromptMemberListItem(member.Members("Name").Value.ToString(), 15, info))
					Case PSMemberTypes.Property '4
						memberlist.Add(New IntelliPromptMemberListItem(member.Members("Name").Value.ToString(), 19, info))
					Case PSMemberTypes.ParameterizedProperty '512
						memberlist.Add(New IntelliPromptMemberListItem(member.Members("Name").Value.ToString(), 51, "ParameterizedProperty: " & info))
					Case PSMemberTypes.AliasProperty '1
						memberlist.Add(New IntelliPromptMemberListItem(member.Members("Name").Value.ToString(), 51, "AliasProperty: " & info))
					Case PSMemberTypes.PropertySet '32
						memberlist.Add(New IntelliPromptMemberListItem(member.Members("Name").Value.ToString(), 51, "PropertySet: " & info))
					Case PSMemberTypes.ScriptProperty '16
						' ScriptProperty items take their image index from Globals.imageindex
						' instead of a fixed number.
						memberlist.Add(New IntelliPromptMemberListItem(member.Members("Name").Value.ToString(), Globals.imageindex, "ScriptProperty: " & info))
					Case PSMemberTypes.NoteProperty '8
						memberlist.Add(New IntelliPromptMemberListItem(member.Members("Name").Value.ToString(), 51, "NoteProperty: " & info))
				End Select
			Next
		End Sub

		''' <summary>
		''' Case-insensitive prefix test over the collected options: search "c" matches both
		''' "comobject" and "com". With no options it returns False.
		''' </summary>
		Public Function hasOption(ByRef pi As ParseInfo, ByVal search As String) As Boolean
			For Each option1 As String In pi.Options
				If option1.ToLower.StartsWith(search.ToLower) Then
					Return True
				End If
			Next
			Return False
		End Function

		''' <summary>
		''' Adds every key directly under HKEY_CLASSES_ROOT that has a CLSID subkey, with image
		''' index 26. Each CLSID key is opened only to test that it exists and is closed at once.
		''' Items are appended without clearing, and the list is not shown here.
		''' </summary>
		Public Sub DoCOMList(ByRef memberlist As IntelliPromptMemberList)
            RaiseEvent WaitCursor(True)
            Dim rootKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.ClassesRoot.OpenSubKey("", False)
			Dim guidKey As Microsoft.Win32.RegistryKey
			For Each progId As String In rootKey.GetSubKeyNames()
				guidKey = Microsoft.Win32.Registry.ClassesRoot.OpenSubKey(progId & "\CLSID", False)
				If guidKey IsNot Nothing Then
					guidKey.Close()
					memberlist.Add(New IntelliPromptMemberListItem(progId, 26))
				End If
			Next
			rootKey.Close()
            RaiseEvent WaitCursor(False)
        End Sub
		'Creates an intellisense menu for dotted .Net fullnames
		'Searches the entire appdomain for findings
		Public Sub CreateNetReflection(ByVal fullname As String, ByRef memberlist As IntelliPromptMemberList)
			Dim types As Type
			If fullname.Length <= 0 Then
				Return
			End If
			memberlist.Clear()
			Dim assemblies() As [Assembly] = System.AppDomain.CurrentDomain.GetAssemblies()
			For Each ass As [Assembly] In assemblies
				' GetType(name, False, False) neither throws on a miss nor ignores case, so
				' "system.io.file" finds nothing.
				types = ass.GetType(fullname, False, False)
				If types IsNot Nothing Then
					memberlist.AddReflectionForTypeMembers(types, CType(10752, IntelliPromptTypeMemberFlags))
					Exit For
				End If
			Next
			' If no type was found, or the found type added no members, fullname is treated as a
			' namespace: each loaded assembly contributes the namespaces and types under it, using
			' one flags entry per assembly, all set to 515.
			If memberlist.Count = 0 Then
				' No types found
				' Try to find namespaces that contain fullname
				Dim namespaces As New Collections.Specialized.StringCollection()
                namespaces.Add(fullname)
				Dim flags() As ActiproSoftware.SyntaxEditor.IntelliPromptNamespaceAndTypeFlags = New ActiproSoftware.SyntaxEditor.IntelliPromptNamespaceAndTypeFlags(assemblies.Length - 1) {}
				For i As Integer = 0 To flags.Length - 1
                    flags(i) = CType(515, IntelliPromptNamespaceAndTypeFlags)
                Next i

				memberlist.AddReflectionForAssemblyNamespacesAndTypes(assemblies, flags, namespaces, Nothing, False)
                ' Descriptions are filled in afterwards. Items with image index 22 are namespaces
                ' named by their Tag; items tagged with a Type are classified. IsEnum is tested
                ' before IsValueType because enums are value types too. Types deriving from
                ' System.Delegate are called delegates and every remaining type a class. Items
                ' with other tags keep their description.
                For Each itm As IntelliPromptMemberListItem In memberlist
                    If itm.ImageIndex = 22 Then
                        itm.Description = String.Format("namespace <b>{0}</b>", itm.Tag.ToString())
                    Else
                        If TypeOf (itm.Tag) Is Type Then
                            Dim obj As [Type] = CType(itm.Tag, [Type])
                            If obj.IsEnum Then
                                itm.Description = String.Format("enum <b>{0}</b>", obj.FullName)
                            ElseIf obj.IsInterface Then
                                itm.Description = String.Format("interface <b>{0}</b>", obj.FullName)
                            ElseIf obj.IsValueType Then
                                itm.Description = String.Format("struct <b>{0}</b>", obj.FullName)
                            ElseIf obj.IsSubclassOf([Type].GetType("System.Delegate")) Then
                                itm.Description = String.Format("delegate <b>{0}</b>", obj.FullName)
                            Else
                                itm.Description = String.Format("class <b>{0}</b>", obj.FullName)
                            End If
                        End If
                    End If
                Next
            End If
		End Sub

		''' <summary>
		''' Collects the type name typed after new-object and lists its members or the namespaces
		''' under it. The first ReadReverse discards the token just before the caret. ID 16, 17 and
		''' 21 tokens are then prepended. The listed IDs end the walk: they include whitespace (1),
		''' line breaks (2), braces (7, 8), operators (13), comments (18), strings (24), parentheses
		''' (25, 26) and the DSC IDs 34 and 35 from DefineLanguage. Other IDs are passed over
		''' without being collected.
		''' </summary>
		Public Sub ContextDotNet(ByRef editor As SyntaxEditor, ByRef memberlist As IntelliPromptMemberList)
            Dim tokens As ActiproSoftware.SyntaxEditor.TokenStream
            Dim token As ActiproSoftware.SyntaxEditor.Addons.Dynamic.DynamicToken
            tokens = editor.Document.GetTokenStream(editor.SelectedView.GetCurrentToken())
            token = DirectCast(tokens.ReadReverse(), ActiproSoftware.SyntaxEditor.Addons.Dynamic.DynamicToken)
            Dim word As String = ""
            While True
                token = DirectCast(tokens.ReadReverse(), ActiproSoftware.SyntaxEditor.Addons.Dynamic.DynamicToken)
                Select Case token.ID
                    Case 16, 17, 21
                        'catchall, minus
                        word = editor.Document.GetTokenText(token) & word
                    Case 1 To 15, 18, 22 To 28, 34, 35
                        Exit While
                End Select

            End While
            RaiseEvent WaitCursor(True)
            CreateNetReflection(word, memberlist)
            RaiseEvent WaitCursor(False)

            If memberlist.Count > 0 Then
                memberlist.Show()
            End If
        End Sub


		''' <summary>
		''' Same backward walk as ContextDotNet, but only ID 16 and 17 tokens are collected and any
		''' unlisted ID ends the call with nothing shown. The collected prefix then selects
		''' HKEY_CLASSES_ROOT keys starting with prefix plus "." (ignoring case), shown without the
		''' prefix: for word "Abc", a key "Abc.Def.1" appears as "Def.1".
		''' </summary>
		Public Sub ContextCOM(ByRef editor As SyntaxEditor, ByRef memberlist As IntelliPromptMemberList)
			Dim tokens As ActiproSoftware.SyntaxEditor.TokenStream
			Dim token As ActiproSoftware.SyntaxEditor.Addons.Dynamic.DynamicToken
			tokens = editor.Document.GetTokenStream(editor.SelectedView.GetCurrentToken())
			token = DirectCast(tokens.ReadReverse(), ActiproSoftware.SyntaxEditor.Addons.Dynamic.DynamicToken)
			Dim word As String = ""
			While True
				token = DirectCast(tokens.ReadReverse(), ActiproSoftware.SyntaxEditor.Addons.Dynamic.DynamicToken)
				Select Case token.ID
					Case 16, 17
						'catchall, minus
						word = editor.Document.GetTokenText(token) & word
					Case 1 To 15, 18, 22 To 28
						Exit While
					Case Else
						Return
				End Select
			End While
            RaiseEvent WaitCursor(True)
            Dim rootKey As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.ClassesRoot.OpenSubKey("", False)
			For Each progId As String In rootKey.GetSubKeyNames()
				If progId.ToLower.StartsWith(word.ToLower & ".") Then
					memberlist.Add(New IntelliPromptMemberListItem(progId.Substring(word.Length + 1), 26))
				End If
			Next
			rootKey.Close()
            RaiseEvent WaitCursor(False)
            If memberlist.Count > 0 Then
				memberlist.Show()
			End If
		End Sub
        ''' <summary>
        ''' Raised with True before and False after the slower lookups in this class (parameter
        ''' sets, registry scans, reflection); subscribers decide what to show. DoTrigger itself
        ''' does not raise it.
        ''' </summary>
        Public Delegate Sub WaitCursorEventHandler(ByVal active As Boolean)
        Public Event WaitCursor As WaitCursorEventHandler

        ''' <summary>
        ''' Adds commands whose names start with word, fetched with get-command word*, or every
        ''' command when word is empty. Aliases get image 21 and a description with their definition
        ''' plus the escaped definition of the resolved command. Functions, workflows and
        ''' configurations get 19 and cmdlets 15. Applications and command types with no branch are
        ''' not added, and a Nothing result from the host adds nothing.
        ''' </summary>
        Public Sub CreateMemberlistCmd(ByVal word As String, ByRef memberlist As IntelliPromptMemberList, ByRef editor As SyntaxEditor)
            Dim info As String
            Dim cmdstring As String
            If word = "" Then
                cmdstring = "get-command"
            Else
                cmdstring = "get-command " & word & "*"
            End If
            info = ""
            Dim objects As Collection(Of PSObject) = _parent.ExecuteSilent(cmdstring)

            If objects Is Nothing Then Return

            For Each obj As PSObject In objects
                Select Case obj.Members("CommandType").Value.ToString.ToLower
                    Case "alias"
                        info = "Alias: <b>" & obj.Members("Definition").Value.ToString() & "</b><br/>" & IntelliPrompt.EscapeMarkupText(obj.Members("ResolvedCommand").Value.Definition)
                        memberlist.Add(New IntelliPromptMemberListItem(obj.Members("Name").Value.ToString(), 21, info))

                    Case "function"
                        memberlist.Add(New IntelliPromptMemberListItem(obj.Members("Name").Value.ToString(), 19))
                    Case "workflow"
                        memberlist.Add(New IntelliPromptMemberListItem(obj.Members("Name").Value.ToString(), 19))
                    Case "cmdlet"
                        memberlist.Add(New IntelliPromptMemberListItem(obj.Members("Name").Value.ToString(), 15))
                    Case "application"
                    ' External apps makes too many items
                    Case "configuration"
                        memberlist.Add(New IntelliPromptMemberListItem(obj.Members("Name").Value.ToString(), 19))
                End Select

            Next

        End Sub

        ''' <summary>
        ''' Walks backwards from the caret over the current line to find the command being typed and
        ''' what follows it. ID 3 tokens are collected lower-cased in Options, nearest first, and
        ''' the nearest becomes CurOption; before any option is seen, all other token text is
        ''' prepended to CurArgs. The walk ends at a line feed, an ID 2 token, a command token (ID
        ''' 14) or an alias token (ID 15).
        ''' </summary>
        Public Function ParseFromPosition(ByRef editor As SyntaxEditor) As ParseInfo
            Dim pi As New ParseInfo()
            Dim token As ActiproSoftware.SyntaxEditor.Addons.Dynamic.DynamicToken
            Dim tokens As ActiproSoftware.SyntaxEditor.TokenStream
            tokens = editor.Document.GetTokenStream(editor.SelectedView.GetCurrentToken())
            While tokens.Position >= 1
                token = DirectCast(tokens.ReadReverse(), ActiproSoftware.SyntaxEditor.Addons.Dynamic.DynamicToken)
                Dim word As String = editor.Document.GetTokenText(token)
                If word = vbLf Then Exit While
                ' Example, if "-Path" is lexed as ID 3 and the command as ID 14: "Get-ChildItem
                ' -Path C:\" gives CurArgs " C:\" (the space token included), Options and
                ' CurOption "-path", and Commandlet "Get-ChildItem".
                Select Case token.ID
                    Case 2 ' linebreak
                        ' parse from linebreak stop
                        Return pi
                    Case 3 ' word
                        If pi.Options.Count = 0 Then
                            pi.CurOption = word.ToLower()
                        End If
                        pi.Options.Add(word.ToLower(), Nothing, Nothing, Nothing)
                    Case 14 ' stop at commandlet
                        pi.Commandlet = word
                        ' The word is sent as typed to get-command through the host; a Nothing
                        ' result returns pi with only Commandlet set.
                        Dim commandinfo As Collection(Of PSObject) = _parent.ExecuteSilent("get-command " & word)
                        If commandinfo Is Nothing Then
                            Return pi
                        End If

                        ' CommandInfo is only set when the lookup returns exactly one cmdlet.
                        ' With zero or several matches, Commandlet is still set but CommandInfo
                        ' stays empty.
                        If commandinfo.Count = 1 Then
                            ' TryCast means a single match that is not a cmdlet, such as a
                            ' function, also leaves CommandInfo Nothing.
                            pi.CommandInfo = TryCast(commandinfo.Item(0).BaseObject, CmdletInfo)

                        End If
                        Return pi
                    ' Alias: only a get-alias result with exactly one entry sets Commandlet, to
                    ' the resolved command's name, and CommandInfo. Otherwise both stay empty,
                    ' unlike the command case, where Commandlet is always set.
                    Case 15
                        Dim aliasinfo As Collection(Of PSObject) = _parent.ExecuteSilent("get-alias " & word)
                        If aliasinfo Is Nothing Then
                            Return pi
                        End If
                        If aliasinfo.Count = 1 Then
                            pi.Commandlet = CStr(aliasinfo(0).Members("ResolvedCommand").Value.Name)
                            pi.CommandInfo = TryCast(aliasinfo(0).Members("ResolvedCommand").Value, CmdletInfo)
                        End If
                        Return pi
                    Case Else
                        If pi.Options.Count = 0 Then
                            pi.CurArgs = word & pi.CurArgs
                        End If
                        Exit Select
                End Select
            End While
            Return pi
        End Function

        ''' <summary>
        ''' Builds the PowerShell DynamicSyntaxLanguage once and caches it in
        ''' Globals.syntaxlanguage; later calls return the cached object unchanged. The token IDs
        ''' set here are what the backward token walks elsewhere in this class switch on: 1
        ''' whitespace, 2 line break, 7 and 8 braces, 13 operators, 18 comments, 24 string bodies,
        ''' 25 and 26 parentheses, and 30 to 35 for names, numbers, variables and DSC words.
        ''' Changing an ID here changes their behaviour.
        ''' </summary>
        Public Function DefineLanguage() As DynamicSyntaxLanguage

            ' define the language if not already defined
            If Globals.syntaxlanguage IsNot Nothing Then
                Return Globals.syntaxlanguage
            End If
            Dim syntaxLanguage As DynamicSyntaxLanguage = New PSPlusLanguage("PowerShell", False)
            ' The DefaultStyle entry is recoloured black and later becomes the default state's
            ' highlighting style.
            Dim defaultStyle As HighlightingStyle = syntaxLanguage.HighlightingStyles("DefaultStyle")

            defaultStyle.ForeColor = Color.Black


            ' Create the Keyword highlighting style
            syntaxLanguage.HighlightingStyles.Add(New HighlightingStyle("ReservedWordStyle", Nothing, Color.Blue, Color.Empty, DefaultableBoolean.Default, DefaultableBoolean.Default, HighlightingStyleLineStyle.Default))
            ' Styles are registered by name before any pattern group looks them up by that name,
            ' so this block has to stay ahead of the lexical states.
            syntaxLanguage.HighlightingStyles.Add(New HighlightingStyle("OperatorStyle", Nothing, Color.Red, Color.Empty, DefaultableBoolean.Default, DefaultableBoolean.Default, HighlightingStyleLineStyle.Default))
            syntaxLanguage.HighlightingStyles.Add(New HighlightingStyle("OperatorWordStyle", Nothing, Color.Red, Color.Empty, DefaultableBoolean.Default, DefaultableBoolean.Default, HighlightingStyleLineStyle.Default))
            syntaxLanguage.HighlightingStyles.Add(New HighlightingStyle("VariableStyle", Nothing, Color.Purple, Color.Empty, DefaultableBoolean.Default, DefaultableBoolean.Default, HighlightingStyleLineStyle.Default))
            syntaxLanguage.HighlightingStyles.Add(New HighlightingStyle("CmdletStyle", Nothing, Color.CadetBlue, Color.Empty, DefaultableBoolean.Default, DefaultableBoolean.Default, HighlightingStyleLineStyle.Default))
            syntaxLanguage.HighlightingStyles.Add(New HighlightingStyle("NetClassStaticStyle", Nothing, Color.Teal, Color.Empty, DefaultableBoolean.Default, DefaultableBoolean.Default, HighlightingStyleLineStyle.Default))
            syntaxLanguage.HighlightingStyles.Add(New HighlightingStyle("NetClassStaticMethodStyle", Nothing, Color.SaddleBrown, Color.Empty, DefaultableBoolean.Default, DefaultableBoolean.Default, HighlightingStyleLineStyle.Default))

            ' CmdletParamStyle differs from CmdletStyle only in its second DefaultableBoolean
            ' being True.
            syntaxLanguage.HighlightingStyles.Add(New HighlightingStyle("CmdletParamStyle", Nothing, Color.CadetBlue, Color.Empty, DefaultableBoolean.Default, DefaultableBoolean.True, HighlightingStyleLineStyle.Default))
            syntaxLanguage.HighlightingStyles.Add(New HighlightingStyle("NumberStyle", Nothing, Color.Black, Color.Empty, DefaultableBoolean.Default, DefaultableBoolean.Default, HighlightingStyleLineStyle.Default))
            syntaxLanguage.HighlightingStyles.Add(New HighlightingStyle("StringDelimiterStyle", Nothing, Color.Maroon, Color.Empty, DefaultableBoolean.Default, DefaultableBoolean.Default, HighlightingStyleLineStyle.Default))
            syntaxLanguage.HighlightingStyles.Add(New HighlightingStyle("StringDefaultStyle", Nothing, Color.Maroon, Color.Empty, DefaultableBoolean.Default, DefaultableBoolean.Default, HighlightingStyleLineStyle.Default))
            syntaxLanguage.HighlightingStyles.Add(New HighlightingStyle("CommentDelimiterStyle", Nothing, Color.Green, Color.Empty, DefaultableBoolean.Default, DefaultableBoolean.Default, HighlightingStyleLineStyle.Default))
            syntaxLanguage.HighlightingStyles.Add(New HighlightingStyle("CommentDefaultStyle", Nothing, Color.Green, Color.Empty, DefaultableBoolean.Default, DefaultableBoolean.Default, HighlightingStyleLineStyle.Default))

            syntaxLanguage.HighlightingStyles.Add(New HighlightingStyle("AutoVars", Nothing, Color.Navy, Color.Empty, DefaultableBoolean.Default, DefaultableBoolean.Default, HighlightingStyleLineStyle.Default))
            syntaxLanguage.HighlightingStyles.Add(New HighlightingStyle("UnknownStyle", Nothing, Color.Black, Color.Empty, DefaultableBoolean.Default, DefaultableBoolean.Default, HighlightingStyleLineStyle.Default))
            syntaxLanguage.HighlightingStyles.Add(New HighlightingStyle("TestStyle", Nothing, Color.Red, Color.Empty, DefaultableBoolean.Default, DefaultableBoolean.Default, HighlightingStyleLineStyle.Default))
            syntaxLanguage.HighlightingStyles.Add(New HighlightingStyle("FunctionLabelStyle", Nothing, Color.MediumBlue, Color.Empty, DefaultableBoolean.Default, DefaultableBoolean.Default, HighlightingStyleLineStyle.Default))
            ' CommentURLStyle and FilePathStyle use line style None and NamespaceStyle Solid; URLs
            ' and file paths also get a hand cursor just below.
            syntaxLanguage.HighlightingStyles.Add(New HighlightingStyle("CommentURLStyle", Nothing, Color.Green, Color.Empty, DefaultableBoolean.Default, DefaultableBoolean.Default, HighlightingStyleLineStyle.None))
            syntaxLanguage.HighlightingStyles.Add(New HighlightingStyle("FilePathStyle", Nothing, Color.Green, Color.Empty, DefaultableBoolean.Default, DefaultableBoolean.Default, HighlightingStyleLineStyle.None))
            syntaxLanguage.HighlightingStyles.Add(New HighlightingStyle("NamespaceStyle", Nothing, Color.Red, Color.Empty, DefaultableBoolean.Default, DefaultableBoolean.Default, HighlightingStyleLineStyle.Solid))
            syntaxLanguage.HighlightingStyles.Add(New HighlightingStyle("NestedConfigurationStyle", Nothing, Color.Black, Color.Empty, DefaultableBoolean.Default, DefaultableBoolean.Default, HighlightingStyleLineStyle.Default))

            syntaxLanguage.HighlightingStyles("CommentURLStyle").Cursor = System.Windows.Forms.Cursors.Hand
            syntaxLanguage.HighlightingStyles("FilePathStyle").Cursor = System.Windows.Forms.Cursors.Hand


            Dim tmp As Integer
            Dim lsString As Integer
            Dim endCloseLiteralString As Integer


            '
            '  Define lexical states
            '
            Dim lsBlockComment As DynamicLexicalState
            ' lsDefault is the state a document starts in. The block-comment, here-string, string
            ' and comment states are registered as its children, and each is entered through its
            ' scope's start pattern.
            Dim lsDefault As New DynamicLexicalState("DefaultState")

            tmp = -1
            lsString = -1
            endCloseLiteralString = -1


            '
            '  Define the block comment lexical state
            '
            lsBlockComment = New DynamicLexicalState("BlockCommentState")

            ' Inside block comments, http and https URLs get their own token and the URL style
            ' with the hand cursor.
            tmp = lsBlockComment.LexicalPatternGroups.Add(New LexicalPatternGroup(LexicalPatternType.Regex, "BlockCommentURLToken", syntaxLanguage.HighlightingStyles("CommentURLStyle"), "https?:// [\w\-\&\~=]+ (\. [\w\-\&\~=]+)* (/ [\w\-./?%=\&\~]*)?"))

            ' Text in a block comment that no pattern matches gets key BlockComment1 and ID 24,
            ' the same ID as string bodies.
            lsBlockComment.DefaultTokenKey = "BlockComment1"
            lsBlockComment.DefaultTokenID = 24
            lsBlockComment.DefaultHighlightingStyle = syntaxLanguage.HighlightingStyles("CommentDelimiterStyle")
            Dim scopeBlockComment As New DynamicLexicalScope With {
                .StartLexicalPatternGroup = New LexicalPatternGroup(LexicalPatternType.Simple, "BlockCommentStartToken", syntaxLanguage.HighlightingStyles("CommentDelimiterStyle"), "<#"),
                .EndLexicalPatternGroup = New LexicalPatternGroup(LexicalPatternType.Simple, "BlockCommentEndToken", syntaxLanguage.HighlightingStyles("CommentDelimiterStyle"), "#>")
            }

            ' Linking the start and end groups as brackets lets the editor pair each "<#" with its
            ' "#>", even lines apart.
            scopeBlockComment.StartLexicalPatternGroup.EndBracket = scopeBlockComment.EndLexicalPatternGroup
            scopeBlockComment.EndLexicalPatternGroup.StartBracket = scopeBlockComment.StartLexicalPatternGroup
            lsBlockComment.LexicalScopes.Add(scopeBlockComment)
            lsBlockComment.LexicalPatternGroups.Add(New LexicalPatternGroup(LexicalPatternType.Regex, "BlockComment", syntaxLanguage.HighlightingStyles("CommentDefaultStyle"), "{WordMacro}+"))
            syntaxLanguage.LexicalStates.Add(lsBlockComment)
            lsDefault.ChildLexicalStates.Add(lsBlockComment)


            '
            '  Define the here-string lexical state
            '
            Dim lsHereString1 As New DynamicLexicalState("HereStringState1")
            ' Double-quoted here-strings open with "@"" and close with ""@"; their body uses ID 24
            ' like other strings.
            lsHereString1.DefaultTokenKey = "HereString1"
            lsHereString1.DefaultTokenID = 24
            lsHereString1.DefaultHighlightingStyle = syntaxLanguage.HighlightingStyles("StringDelimiterStyle")

            'Define a new scope for open and close literal characters
            Dim scopeHereStringLiteral As New DynamicLexicalScope With {
                .StartLexicalPatternGroup = New LexicalPatternGroup(LexicalPatternType.Simple, "HereStringStartToken", syntaxLanguage.HighlightingStyles("StringDelimiterStyle"), "@""")
            }
            scopeHereStringLiteral.EndLexicalPatternGroup = New LexicalPatternGroup(LexicalPatternType.Simple, "HereStringEndToken", syntaxLanguage.HighlightingStyles("StringDelimiterStyle"), """@")

            'Make the open literal pattern open a new group scope
            scopeHereStringLiteral.StartLexicalPatternGroup.EndBracket = scopeHereStringLiteral.EndLexicalPatternGroup
            scopeHereStringLiteral.EndLexicalPatternGroup.StartBracket = scopeHereStringLiteral.StartLexicalPatternGroup

            ' Add the scope to the lsHereString1 and syntaxLanguage lexical states
            lsHereString1.LexicalScopes.Add(scopeHereStringLiteral)
            lsHereString1.LexicalPatternGroups.Add(New LexicalPatternGroup(LexicalPatternType.Regex, "HereString1", syntaxLanguage.HighlightingStyles("StringDelimiterStyle"), "{WordMacro}+"))
            syntaxLanguage.LexicalStates.Add(lsHereString1)
            lsDefault.ChildLexicalStates.Add(lsHereString1)


            ' Single-quoted here-strings: "@'" only opens the scope when a line terminator follows
            ' it, and "'@" closes it. The delimiters use ReservedWordStyle while the body keeps
            ' the string style.
            Dim lsHereString2 As New DynamicLexicalState("HereStringState2")
            lsHereString2.DefaultTokenKey = "HereString2"
            lsHereString2.DefaultTokenID = 24
            lsHereString2.DefaultHighlightingStyle = syntaxLanguage.HighlightingStyles("StringDelimiterStyle")


            'Define a new scope for open and close literal characters
            Dim scopeHereStringLiteral2 As New DynamicLexicalScope With {
                .StartLexicalPatternGroup = New LexicalPatternGroup(LexicalPatternType.Simple, "HereStringStartToken", syntaxLanguage.HighlightingStyles("ReservedWordStyle"), "@'", "{LineTerminatorMacro}"),
                .EndLexicalPatternGroup = New LexicalPatternGroup(LexicalPatternType.Simple, "HereStringEndToken", syntaxLanguage.HighlightingStyles("ReservedWordStyle"), "'@")
            }
            'Make the open literal pattern open a new group scope
            scopeHereStringLiteral2.StartLexicalPatternGroup.EndBracket = scopeHereStringLiteral2.EndLexicalPatternGroup
            scopeHereStringLiteral2.EndLexicalPatternGroup.StartBracket = scopeHereStringLiteral2.StartLexicalPatternGroup


            ' Add the scope to the lsHereString2 and syntaxLanguage lexical states
            lsHereString2.LexicalScopes.Add(scopeHereStringLiteral2)
            lsHereString2.LexicalPatternGroups.Add(New LexicalPatternGroup(LexicalPatternType.Regex, "HereString2", syntaxLanguage.HighlightingStyles("StringDelimiterStyle"), "{WordMacro}+"))
            syntaxLanguage.LexicalStates.Add(lsHereString2)
            lsDefault.ChildLexicalStates.Add(lsHereString2)


            '
            '  Define the default lexical state
            '


            ' Define whitespace group
            tmp = lsDefault.LexicalPatternGroups.Add(New LexicalPatternGroup(LexicalPatternType.Regex, "WhitespaceToken", syntaxLanguage.HighlightingStyles("UnknownStyle"), "{WhitespaceMacro}+"))
            ' Whitespace runs are marked as whitespace with ID 1, which GetCurrentWord stops at
            ' and the backward walks skip or stop on.
            lsDefault.LexicalPatternGroups(tmp).IsWhitespace = True
            lsDefault.LexicalPatternGroups(tmp).TokenID = 1

            ' Define line-breaks group
            tmp = lsDefault.LexicalPatternGroups.Add(New LexicalPatternGroup(LexicalPatternType.Regex, "LineTerminatorToken", syntaxLanguage.HighlightingStyles("UnknownStyle"), "{LineTerminatorMacro}"))
            ' Line terminators get ID 2; ParseFromPosition and the space and objectmember walks
            ' stop on it.
            lsDefault.LexicalPatternGroups(tmp).TokenID = 2

            ' Define braces and brackets groups
            lsString = lsDefault.LexicalPatternGroups.Add(New LexicalPatternGroup(LexicalPatternType.Simple, "OpenParenthesisToken", syntaxLanguage.HighlightingStyles("UnknownStyle"), "("))
            ' Parentheses get IDs 25 and 26 and are linked as a bracket pair; lsString and
            ' endCloseLiteralString are reused here as the indices of the last added open and
            ' close groups.
            lsDefault.LexicalPatternGroups(lsString).TokenID = 25
            endCloseLiteralString = lsDefault.LexicalPatternGroups.Add(New LexicalPatternGroup(LexicalPatternType.Simple, "CloseParenthesisToken", syntaxLanguage.HighlightingStyles("UnknownStyle"), ")"))
            lsDefault.LexicalPatternGroups(endCloseLiteralString).TokenID = 26
            lsDefault.LexicalPatternGroups(endCloseLiteralString).Key = "CloseParenthesisPatternGroup"
            lsDefault.LexicalPatternGroups(endCloseLiteralString).StartBracket = lsDefault.LexicalPatternGroups(lsString)
            lsDefault.LexicalPatternGroups(lsString).Key = "OpenParenthesisPatternGroup"
            lsDefault.LexicalPatternGroups(lsString).EndBracket = lsDefault.LexicalPatternGroups(endCloseLiteralString)

            ' Curly braces get IDs 7 and 8 and are paired the same way.
            lsString = lsDefault.LexicalPatternGroups.Add(New LexicalPatternGroup(LexicalPatternType.Simple, "OpenCurlyBraceToken", syntaxLanguage.HighlightingStyles("UnknownStyle"), "{"))
            lsDefault.LexicalPatternGroups(lsString).TokenID = 7
            endCloseLiteralString = lsDefault.LexicalPatternGroups.Add(New LexicalPatternGroup(LexicalPatternType.Simple, "CloseCurlyBraceToken", syntaxLanguage.HighlightingStyles("UnknownStyle"), "}"))
            lsDefault.LexicalPatternGroups(endCloseLiteralString).TokenID = 8
            lsDefault.LexicalPatternGroups(endCloseLiteralString).Key = "CloseCurlyBracePatternGroup"
            lsDefault.LexicalPatternGroups(endCloseLiteralString).StartBracket = lsDefault.LexicalPatternGroups(lsString)
            lsDefault.LexicalPatternGroups(lsString).Key = "OpenCurlyBracePatternGroup"
            lsDefault.LexicalPatternGroups(lsString).EndBracket = lsDefault.LexicalPatternGroups(endCloseLiteralString)

            ' Square brackets are paired for matching but get no TokenID here.
            lsString = lsDefault.LexicalPatternGroups.Add(New LexicalPatternGroup(LexicalPatternType.Simple, "OpenSquareBraceToken", syntaxLanguage.HighlightingStyles("UnknownStyle"), "["))
            endCloseLiteralString = lsDefault.LexicalPatternGroups.Add(New LexicalPatternGroup(LexicalPatternType.Simple, "CloseSquareBraceToken", syntaxLanguage.HighlightingStyles("UnknownStyle"), "]"))
            lsDefault.LexicalPatternGroups(endCloseLiteralString).Key = "CloseSquareBracePatternGroup"
            lsDefault.LexicalPatternGroups(endCloseLiteralString).StartBracket = lsDefault.LexicalPatternGroups(lsString)
            lsDefault.LexicalPatternGroups(lsString).Key = "OpenSquareBracePatternGroup"
            lsDefault.LexicalPatternGroups(lsString).EndBracket = lsDefault.LexicalPatternGroups(endCloseLiteralString)

            ' define brackets for the #region tag
            lsString = lsDefault.LexicalPatternGroups.Add(New LexicalPatternGroup(LexicalPatternType.Simple, "OpenRegionTag", syntaxLanguage.HighlightingStyles("ReservedWordStyle"), "#region"))

            endCloseLiteralString = lsDefault.LexicalPatternGroups.Add(New LexicalPatternGroup(LexicalPatternType.Simple, "CloseRegionTag", syntaxLanguage.HighlightingStyles("ReservedWordStyle"), "#endregion"))
            lsDefault.LexicalPatternGroups(endCloseLiteralString).Key = "CloseRegionTagPatternGroup"
            ' #region and #endregion are recognised only after optional whitespace at the start of
            ' a line or of the document, so "#region" later in a line is not a region tag.
            lsDefault.LexicalPatternGroups(endCloseLiteralString).LookBehindPattern = "{LineTerminatorMacro}({WhitespaceMacro})*|\A({WhitespaceMacro})*"
            lsDefault.LexicalPatternGroups(endCloseLiteralString).StartBracket = lsDefault.LexicalPatternGroups(lsString)
            lsDefault.LexicalPatternGroups(lsString).Key = "OpenRegionTagPatternGroup"
            lsDefault.LexicalPatternGroups(lsString).LookBehindPattern = "{LineTerminatorMacro}({WhitespaceMacro})*|\A({WhitespaceMacro})*"
            lsDefault.LexicalPatternGroups(lsString).EndBracket = lsDefault.LexicalPatternGroups(endCloseLiteralString)
            ' param is matched case-sensitively and only when a non-word character or the end of
            ' text follows, so "params" is not taken.
            tmp = lsDefault.LexicalPatternGroups.Add(New LexicalPatternGroup(LexicalPatternType.Simple, "ParamToken", syntaxLanguage.HighlightingStyles("ReservedWordStyle"), "param", "{NonWordMacro}|\z"))

            lsDefault.LexicalPatternGroups(tmp).CaseSensitivity = CaseSensitivity.Sensitive
            lsDefault.LexicalPatternGroups(tmp).Add(New LexicalPattern("param"))
            ' node 
            tmp = lsDefault.LexicalPatternGroups.Add(New LexicalPatternGroup(LexicalPatternType.Simple, "NodeToken", syntaxLanguage.HighlightingStyles("NestedConfigurationStyle"), "node", "{NonWordMacro}|\z"))
            lsDefault.LexicalPatternGroups(tmp).CaseSensitivity = CaseSensitivity.Sensitive
            lsDefault.LexicalPatternGroups(tmp).Add(New LexicalPattern("node"))

            'import-dscresource 
            tmp = lsDefault.LexicalPatternGroups.Add(New LexicalPatternGroup(LexicalPatternType.Simple, "DscResourceToken", syntaxLanguage.HighlightingStyles("NestedConfigurationStyle"), "import-dscresource", "{NonWordMacro}|\z"))
            lsDefault.LexicalPatternGroups(tmp).CaseSensitivity = CaseSensitivity.Sensitive
            lsDefault.LexicalPatternGroups(tmp).Add(New LexicalPattern("import-dscresource"))

            ' Define keyword definition tokens group, e.g. " function "
            tmp = lsDefault.LexicalPatternGroups.Add(New LexicalPatternGroup(LexicalPatternType.Regex, "ReservedWordToken", syntaxLanguage.HighlightingStyles("FunctionLabelStyle"), "[^\s]+", "\s*\s"))
            lsDefault.LexicalPatternGroups(tmp).LookBehindPattern = "{LineTerminatorMacro}\s*(function|filter|cmdlet)\s*"
            lsDefault.LexicalPatternGroups(tmp).TokenID = 30
            tmp = lsDefault.LexicalPatternGroups.Add(New LexicalPatternGroup(LexicalPatternType.Regex, "ReservedWordToken", syntaxLanguage.HighlightingStyles("FunctionLabelStyle"), "[^\s]+", "\s*\("))
            lsDefault.LexicalPatternGroups(tmp).LookBehindPattern = "{LineTerminatorMacro}\s*(function|filter|cmdlet)\s*"
            lsDefault.LexicalPatternGroups(tmp).TokenID = 30

            tmp = lsDefault.LexicalPatternGroups.Add(New LexicalPatternGroup(LexicalPatternType.Regex, "ReservedWordToken", syntaxLanguage.HighlightingStyles("FunctionLabelStyle"), "[^\s]+", "\s*\{"))
            lsDefault.LexicalPatternGroups(tmp).LookBehindPattern = "{LineTerminatorMacro}\s*(function|filter|cmdlet|workflow|configuration)\s*"
            lsDefault.LexicalPatternGroups(tmp).TokenID = 30
            tmp = lsDefault.LexicalPatternGroups.Add(New LexicalPatternGroup(LexicalPatternType.Regex, "ReservedWordToken", syntaxLanguage.HighlightingStyles("FunctionLabelStyle"), "[^\s]+", "\s*\-"))
            lsDefault.LexicalPatternGroups(tmp).LookBehindPattern = "{LineTerminatorMacro}\s*(cmdlet)\s*"
            lsDefault.LexicalPatternGroups(tmp).TokenID = 30
            ' DSC params
            tmp = lsDefault.LexicalPatternGroups.Add(New LexicalPatternGroup(LexicalPatternType.Regex, "ReservedWordToken", syntaxLanguage.HighlightingStyles("FunctionLabelStyle"), "[^\s]+", "\s*\{"))
            lsDefault.LexicalPatternGroups(tmp).LookBehindPattern = "{LineTerminatorMacro}\s*(group|service|script|registry|environment|xWebsite|File|WindowsFeature)\s*"
            lsDefault.LexicalPatternGroups(tmp).TokenID = 30

            ' end dsc params

            ' Define escape sequence tokens group, e.g "`t"
            tmp = lsDefault.LexicalPatternGroups.Add(New LexicalPatternGroup(LexicalPatternType.Regex, "EscapeSequence", syntaxLanguage.HighlightingStyles("ReservedWordStyle"), "`({WordMacro})"))

            ' backtick token
            tmp = lsDefault.LexicalPatternGroups.Add(New LexicalPatternGroup(LexicalPatternType.Regex, "HyphenBackTick", syntaxLanguage.HighlightingStyles("CmdletStyle"), "`", "{LineTerminatorMacro}"))

            ' Statement separators ";" and "|" share one group in ReservedWordStyle.
            tmp = lsDefault.LexicalPatternGroups.Add(New LexicalPatternGroup(LexicalPatternType.Simple, "CmdDividers", syntaxLanguage.HighlightingStyles("ReservedWordStyle"), ";"))
            lsDefault.LexicalPatternGroups(tmp).Add(New LexicalPattern("|"))

            ' Automatic variables are matched literally and case-sensitively with ID 33, so
            ' "$args" in lower case does not match this group although "$Args" does.
            Dim autovariables As String() = Split("$$ $? $^ $_ $Args $DebugPreference $Error $ErrorActionPreference $foreach $Input $LASTEXITCODE $MaximumAliasCount $MaximumDriveCount $MaximumFunctionCount $MaximumHistoryCount $MaximumVariableCount $PsHome $Host $OFS $ReportErrorShowExceptionClass $ReportErrorShowInnerException $ReportErrorShowSource $ReportErrorShowStackTrace $ShouldProcessPreference $ShouldProcessReturnPreference $StackTrace $VerbosePreference $WarningPreference $PSDefaultParameterValues $PSModuleAutoLoadingPreference $AllNodes $Node $ConfigurationData", " ")

            ' add system variables case sensitive
            tmp = lsDefault.LexicalPatternGroups.Add(New LexicalPatternGroup(LexicalPatternType.Simple, "PSAutoVars", syntaxLanguage.HighlightingStyles("AutoVars"), "$$", "{NonWordMacro}|\z"))
            lsDefault.LexicalPatternGroups(tmp).CaseSensitivity = CaseSensitivity.Sensitive
            lsDefault.LexicalPatternGroups(tmp).TokenID = 33

            For Each autovar As String In autovariables
                lsDefault.LexicalPatternGroups(tmp).Add(New LexicalPattern(autovar))
            Next


            ' boolean words, case insensitive
            tmp = lsDefault.LexicalPatternGroups.Add(New LexicalPatternGroup(LexicalPatternType.Simple, "BooleanToken", syntaxLanguage.HighlightingStyles("ReservedWordStyle"), "$false", "{NonWordMacro}|\z"))
            lsDefault.LexicalPatternGroups(tmp).CaseSensitivity = CaseSensitivity.Insensitive
            Dim sensitivewords() As String = Split("$true $false true false", " ")
            For Each sensitiveword As String In sensitivewords
                lsDefault.LexicalPatternGroups(tmp).Add(New LexicalPattern(sensitiveword))

            Next

            ' Define number tokens group, e.g. "1", "3.14" or "0xFF"
            ' real number
            tmp = lsDefault.LexicalPatternGroups.Add(New LexicalPatternGroup(LexicalPatternType.Regex, "RealNumberToken", syntaxLanguage.HighlightingStyles("NumberStyle"), "{DigitMacro}* \. {DigitMacro}+ ([Ee] [\+\-]? {DigitMacro}+)?", "{NonWordMacro}|\z"))
            lsDefault.LexicalPatternGroups(tmp).Add(New LexicalPattern("{DigitMacro}+ [Ee] [\+\-]? {DigitMacro}+"))
            lsDefault.LexicalPatternGroups(tmp).TokenID = 31


            ' integer number
            tmp = lsDefault.LexicalPatternGroups.Add(New LexicalPatternGroup(LexicalPatternType.Regex, "IntegerNumberToken", syntaxLanguage.HighlightingStyles("NumberStyle"), "{DigitMacro}+", "{NonWordMacro}|\z"))
            lsDefault.LexicalPatternGroups(tmp).TokenID = 31

            ' hexadecimal number
            tmp = lsDefault.LexicalPatternGroups.Add(New LexicalPatternGroup(LexicalPatternType.Regex, "HexIntegerNumberToken", syntaxLanguage.HighlightingStyles("NumberStyle"), "0 [xX] {HexDigitMacro}+", "{NonWordMacro}"))
            lsDefault.LexicalPatternGroups(tmp).TokenID = 31

            tmp = lsDefault.LexicalPatternGroups.Add(New LexicalPatternGroup(LexicalPatternType.Regex, "NetClassStatic", syntaxLanguage.HighlightingStyles("NetClassStaticStyle"), [String].Empty, "\]"))
            lsDefault.LexicalPatternGroups(tmp).LookBehindPattern = "(\w|\.)+|(\w|\.)+\[\]"
            ' Member names after a static accessor: "[Math]::Round(" marks Round, and the array
            ' form "[int[]]::" works the same.
            tmp = lsDefault.LexicalPatternGroups.Add(New LexicalPatternGroup(LexicalPatternType.Regex, "NetClassStaticMethod", syntaxLanguage.HighlightingStyles("NetClassStaticMethodStyle"), "({WordMacro})+", ",|\)|;|\(|{WhitespaceMacro}|{LineTerminatorMacro}|@|\z|\."))
            lsDefault.LexicalPatternGroups(tmp).LookBehindPattern = "\[(\w|\.)+\]::|\[(\w|\.)+\[\]\]::"
            ' A name after a dot: the ExpandProperty variant may be followed by "[" or ".", the
            ' ExpandMethod variant by "(" but not by ".".
            tmp = lsDefault.LexicalPatternGroups.Add(New LexicalPatternGroup(LexicalPatternType.Regex, "NetClassStaticMethodExpandProperty", syntaxLanguage.HighlightingStyles("NetClassStaticMethodStyle"), "({WordMacro})+", ",|\)|;|\[|{WhitespaceMacro}|{LineTerminatorMacro}|@|\z|\."))
            lsDefault.LexicalPatternGroups(tmp).LookBehindPattern = "\."
            tmp = lsDefault.LexicalPatternGroups.Add(New LexicalPatternGroup(LexicalPatternType.Regex, "NetClassStaticMethodExpandMethod", syntaxLanguage.HighlightingStyles("NetClassStaticMethodStyle"), "({WordMacro})+", ",|\)|;|\(|{WhitespaceMacro}|{LineTerminatorMacro}|@|\z"))
            lsDefault.LexicalPatternGroups(tmp).LookBehindPattern = "\."
            ' Dotted words of two or more parts, such as System.IO.File.
            tmp = lsDefault.LexicalPatternGroups.Add(New LexicalPatternGroup(LexicalPatternType.Regex, "Dotted", syntaxLanguage.HighlightingStyles("NetClassStaticMethodStyle"), "(\w+\.){1,}\w+"))

            ' file path
            tmp = lsDefault.LexicalPatternGroups.Add(New LexicalPatternGroup(LexicalPatternType.Regex, "FilePathToken", syntaxLanguage.HighlightingStyles("FilePathStyle"), "[a-z]+\:\\[^\/\:\?\*\""\<\>\|\n\s]*", "{WhitespaceMacro}|{LineTerminatorMacro}|\||\z|\)"))
            tmp = lsDefault.LexicalPatternGroups.Add(New LexicalPatternGroup(LexicalPatternType.Regex, "FilePathToken", syntaxLanguage.HighlightingStyles("FilePathStyle"), "\.\\[^\/\:\?\*\""\<\>\|\n\s]*", "{WhitespaceMacro}|{LineTerminatorMacro}|\||\z|\)"))
            lsDefault.LexicalPatternGroups(tmp).LookBehindPattern = "\{|\(|\||=|{WhitespaceMacro}|{LineTerminatorMacro}|\A"
            tmp = lsDefault.LexicalPatternGroups.Add(New LexicalPatternGroup(LexicalPatternType.Regex, "FilePathToken", syntaxLanguage.HighlightingStyles("FilePathStyle"), "\$[a-z]+\:[a-z]+\\[^\/\:\?\*\""\<\>\|\n\s]*", "{WhitespaceMacro}|{LineTerminatorMacro}|\||\z|\)"))
            lsDefault.LexicalPatternGroups(tmp).LookBehindPattern = "\{|\(|\||=|{WhitespaceMacro}|{LineTerminatorMacro}|\A"
            tmp = lsDefault.LexicalPatternGroups.Add(New LexicalPatternGroup(LexicalPatternType.Regex, "FilePathToken", syntaxLanguage.HighlightingStyles("FilePathStyle"), "\$[a-z]+\\[^\/\:\?\*\""\<\>\|\n\s]*", "{WhitespaceMacro}|{LineTerminatorMacro}|\||\z|\)"))
            lsDefault.LexicalPatternGroups(tmp).LookBehindPattern = "\{|\(|\||=|{WhitespaceMacro}|{LineTerminatorMacro}|\A"

            ' namespace
            tmp = lsDefault.LexicalPatternGroups.Add(New LexicalPatternGroup(LexicalPatternType.Regex, "NamespaceToken", syntaxLanguage.HighlightingStyles("NamespaceStyle"), "({WordMacro})+(\\({WordMacro})+){1,}", "{WhitespaceMacro}|{LineTerminatorMacro}|\||\z|\)"))
            lsDefault.LexicalPatternGroups(tmp).LookBehindPattern = "\{|\(|\||=|{WhitespaceMacro}|{LineTerminatorMacro}|\A"

            ' cmdlet token
            tmp = lsDefault.LexicalPatternGroups.Add(New LexicalPatternGroup(LexicalPatternType.Regex, "CmdletToken", syntaxLanguage.HighlightingStyles("CmdletStyle"), "\w+\-[a-z0-9\._]+", "{WhitespaceMacro}|{LineTerminatorMacro}|\||\z|\)"))
            lsDefault.LexicalPatternGroups(tmp).LookBehindPattern = "\{|\(|\||=|{WhitespaceMacro}|{LineTerminatorMacro}|\A"
            tmp = lsDefault.LexicalPatternGroups.Add(New LexicalPatternGroup(LexicalPatternType.Regex, "CmdletTokenStart", syntaxLanguage.HighlightingStyles("CmdletStyle"), "\w+\-", "{WhitespaceMacro}|{LineTerminatorMacro}|\||\z|\)"))
            lsDefault.LexicalPatternGroups(tmp).LookBehindPattern = "\{|\(|\||=|{WhitespaceMacro}|{LineTerminatorMacro}|\A"

            ' Define variable tokens group, e.g. "$var"
            tmp = lsDefault.LexicalPatternGroups.Add(New LexicalPatternGroup(LexicalPatternType.Regex, "VariableToken", syntaxLanguage.HighlightingStyles("VariableStyle"), "\$ ({WordMacro})+ (\: ({WordMacro})+)?", "{NonWordMacro}|\z"))
            lsDefault.LexicalPatternGroups(tmp).TokenID = 32

            ' Define reserved word tokens group, e.g. " for "
            tmp = lsDefault.LexicalPatternGroups.Add(New LexicalPatternGroup(LexicalPatternType.Simple, "ReservedWordToken", syntaxLanguage.HighlightingStyles("ReservedWordStyle"), "break", "{NonWordMacro}|\z"))
            lsDefault.LexicalPatternGroups(tmp).CaseSensitivity = CaseSensitivity.Sensitive
            Dim reservewords As String() = Split("continue do for foreach while if switch until where function filter else elseif in return Throw trap exit begin break catch class data define dynamicparam end finally from param process try using var inlinescript parallel sequence workflow configuration", " ")
            For Each reserveword As String In reservewords
                lsDefault.LexicalPatternGroups(tmp).Add(New LexicalPattern(reserveword))
            Next
            ' DSC resources
            tmp = lsDefault.LexicalPatternGroups.Add(New LexicalPatternGroup(LexicalPatternType.Simple, "DSCResourcesWordToken", syntaxLanguage.HighlightingStyles("NestedConfigurationStyle"), "file", "{NonWordMacro}|\z"))
            lsDefault.LexicalPatternGroups(tmp).CaseSensitivity = CaseSensitivity.Sensitive
            Dim dscresources As String() = Split("archive environment group log Package registry script service user windowsfeature windowsProcess localconfigurationmanager", " ")
            lsDefault.LexicalPatternGroups(tmp).TokenID = 34
            For Each s As String In dscresources
                lsDefault.LexicalPatternGroups(tmp).Add(New LexicalPattern(s))
            Next
            tmp = lsDefault.LexicalPatternGroups.Add(New LexicalPatternGroup(LexicalPatternType.Simple, "DSCPropertiesToken", syntaxLanguage.HighlightingStyles("NestedConfigurationStyle"), "DestinationPath", "{NonWordMacro}|\z"))
            lsDefault.LexicalPatternGroups(tmp).CaseSensitivity = CaseSensitivity.Sensitive
            Dim dscresources2 As String() = Split("Attributes Checksum Contents Credential Ensure Force Recurse DependsOn SourcePath Type MatchSource Destination Validate Name Path Value GroupName Description Members MembersToExclude MembersToInclude Message ProductId Arguments LogPath ReturnCode Key ValueName Hex ValueData ValueType GetScript SetScript TestScript BuiltInAccount StartupType State UserName Disabled FullName Password PasswordChangeNotAllowed PasswordChangeRequired PasswordNeverExpires IncludeAllSubFeature Source StandardErrorPath StandardInputPath StandardOutputPath WorkingDirectory AllowModuleOverwrite CertificateID ConfigurationID ConfigurationMode ConfigurationModeFrequencyMins DownloadManagerCustomData DownloadManagerName RebootNodeIfNeeded RefreshFrequencyMins RefreshMode", " ")
            lsDefault.LexicalPatternGroups(tmp).TokenID = 35
            For Each s As String In dscresources2
                lsDefault.LexicalPatternGroups(tmp).Add(New LexicalPattern(s))
            Next
            tmp = lsDefault.LexicalPatternGroups.Add(New LexicalPatternGroup(LexicalPatternType.Regex, "IdentifierToken", syntaxLanguage.HighlightingStyles("ReservedWordStyle"), "(_ | {AlphaMacro})({WordMacro})*"))

            ' Define operators token group, e.g. "-eq"
            tmp = lsDefault.LexicalPatternGroups.Add(New LexicalPatternGroup(LexicalPatternType.Simple, "OperatorToken", syntaxLanguage.HighlightingStyles("OperatorWordStyle"), "-eq", "{NonWordMacro}|\z"))
            lsDefault.LexicalPatternGroups(tmp).CaseSensitivity = CaseSensitivity.Sensitive
            Dim operators As String() = Split("-ne -gt -ge -lt -le -ieq -ine -igt -ige -ilt -ile -ceq -cne -cgt -cge -clt -cle -like -notlike -match -notmatch -ilike -inotlike -imatch -inotmatch -clike -cnotlike -cmatch -cnotmatch -contains -notcontains -icontains -inotcontains -ccontains -cnotcontains -isnot -is -as -replace -ireplace -creplace -and -or -band -bor -not -bnot -f -casesensitive -exact -file -regex -wildcard -split -join", " ")
            For Each [operator] As String In operators
                lsDefault.LexicalPatternGroups(tmp).Add(New LexicalPattern([operator]))
            Next
            lsDefault.LexicalPatternGroups(tmp).TokenID = 13

            ' Define cmdlet parameter token group, e.g. "-whatif"
            tmp = lsDefault.LexicalPatternGroups.Add(New LexicalPatternGroup(LexicalPatternType.Regex, "CmdletParamToken", syntaxLanguage.HighlightingStyles("CmdletParamStyle"), "\- ({WordMacro})+", "\;|\)|\}|\||{WhitespaceMacro}|{LineTerminatorMacro}|\z"))
            lsDefault.LexicalPatternGroups(tmp).LookBehindPattern = "{WhitespaceMacro}|{LineTerminatorMacro}"
            tmp = lsDefault.LexicalPatternGroups.Add(New LexicalPatternGroup(LexicalPatternType.Regex, "CmdletParamTokenStart", syntaxLanguage.HighlightingStyles("CmdletParamStyle"), "\-", "\)|\}|\||{WhitespaceMacro}|{LineTerminatorMacro}|\z"))
            lsDefault.LexicalPatternGroups(tmp).LookBehindPattern = "{WhitespaceMacro}|{LineTerminatorMacro}"

            tmp = lsDefault.LexicalPatternGroups.Add(New LexicalPatternGroup(LexicalPatternType.Regex, "RegularParamToken", syntaxLanguage.HighlightingStyles("CmdletParamStyle"), "\/({WordMacro})+", "\)|\}|\||{WhitespaceMacro}|{LineTerminatorMacro}|\z"))
            lsDefault.LexicalPatternGroups(tmp).LookBehindPattern = "{WhitespaceMacro}|{LineTerminatorMacro}"

            ' Symbol operators such as ++, += and = also get ID 13, which the objectmember walk
            ' skips directly before the caret.
            tmp = lsDefault.LexicalPatternGroups.Add(New LexicalPatternGroup(LexicalPatternType.Simple, "OperatorToken", syntaxLanguage.HighlightingStyles("OperatorStyle"), "++"))
            operators = Split("-- += -= *= /= %= ! + - * / % =", " ")
            For Each [operator] As String In operators
                lsDefault.LexicalPatternGroups(tmp).Add(New LexicalPattern([operator]))
            Next
            lsDefault.LexicalPatternGroups(tmp).TokenID = 13


            '
            '  Define the string literal lexical state
            '
            Dim lsString2 As New DynamicLexicalState("StringState")
            lsString2.DefaultTokenKey = "String"
            lsString2.DefaultTokenID = 24
            lsString2.DefaultHighlightingStyle = syntaxLanguage.HighlightingStyles("StringDelimiterStyle")

            'Define a new scope for open and close literal characters
            Dim scopeStringLiteral As New DynamicLexicalScope With {
                .StartLexicalPatternGroup = New LexicalPatternGroup(LexicalPatternType.Regex, "StringStartToken", syntaxLanguage.HighlightingStyles("StringDelimiterStyle"), "\"" (?= .*\"")"),
                .EndLexicalPatternGroup = New LexicalPatternGroup(LexicalPatternType.Regex, "StringEndToken", syntaxLanguage.HighlightingStyles("StringDelimiterStyle"), "[\""\n]")
            }
            scopeStringLiteral.EndLexicalPatternGroup.LookBehindPattern = "[^`]"

            'Make the open literal pattern open a new group scope of type scopeStringLiteral
            scopeStringLiteral.StartLexicalPatternGroup.EndBracket = scopeStringLiteral.EndLexicalPatternGroup
            scopeStringLiteral.EndLexicalPatternGroup.StartBracket = scopeStringLiteral.StartLexicalPatternGroup


            ' Add the scope to the lsString2 and syntaxLanguage lexical states
            lsString2.LexicalScopes.Add(scopeStringLiteral)
            lsString2.LexicalPatternGroups.Add(New LexicalPatternGroup(LexicalPatternType.Regex, "String", syntaxLanguage.HighlightingStyles("StringDelimiterStyle"), "{WordMacro}+"))
            syntaxLanguage.LexicalStates.Add(lsString2)
            lsDefault.ChildLexicalStates.Add(lsString2)


            '
            '  Define the second string state
            '
            Dim lsString3 As New DynamicLexicalState("StringState2")
            lsString3.DefaultTokenKey = "String2"
            lsString3.DefaultTokenID = 24
            lsString3.DefaultHighlightingStyle = syntaxLanguage.HighlightingStyles("StringDefaultStyle")

            'Define a new scope for open and close literal characters
            Dim scopeStringLiteral2 As New DynamicLexicalScope With {
                .StartLexicalPatternGroup = New LexicalPatternGroup(LexicalPatternType.Regex, "StringStartToken2", syntaxLanguage.HighlightingStyles("StringDelimiterStyle"), "' (?= .*')"),
                .EndLexicalPatternGroup = New LexicalPatternGroup(LexicalPatternType.Regex, "StringEndToken2", syntaxLanguage.HighlightingStyles("StringDelimiterStyle"), "[\'\n]")
            }


            'Make the open literal pattern open a new group scope of type scopeStringLiteral
            scopeStringLiteral2.StartLexicalPatternGroup.EndBracket = scopeStringLiteral2.EndLexicalPatternGroup
            scopeStringLiteral2.EndLexicalPatternGroup.StartBracket = scopeStringLiteral2.StartLexicalPatternGroup


            ' Add the scope to the lsString3 and syntaxLanguage lexical states
            lsString3.LexicalScopes.Add(scopeStringLiteral2)
            ' File paths inside quotes may contain spaces and end just before the closing quote of
            ' their own string kind, so 'C:\Program Files\x.txt' is one path token.
            tmp = lsString3.LexicalPatternGroups.Add(New LexicalPatternGroup(LexicalPatternType.Regex, "FilePathToken", syntaxLanguage.HighlightingStyles("FilePathStyle"), "[a-z]+\:\\[^\/\:\?\*\""\<\>\|\n]*", "\'"))
            tmp = lsString3.LexicalPatternGroups.Add(New LexicalPatternGroup(LexicalPatternType.Regex, "FilePathToken", syntaxLanguage.HighlightingStyles("FilePathStyle"), "\.\\[^\/\:\?\*\""\<\>\|\n]*", "\'"))
            tmp = lsString3.LexicalPatternGroups.Add(New LexicalPatternGroup(LexicalPatternType.Regex, "FilePathToken", syntaxLanguage.HighlightingStyles("FilePathStyle"), "\$[a-z]+\:[a-z]+\\[^\/\:\?\*\""\<\>\|\n]*", "\'"))
            tmp = lsString3.LexicalPatternGroups.Add(New LexicalPatternGroup(LexicalPatternType.Regex, "FilePathToken", syntaxLanguage.HighlightingStyles("FilePathStyle"), "\$[a-z]+\\[^\/\:\?\*\""\<\>\|\n]*", "\'"))
            tmp = lsString2.LexicalPatternGroups.Add(New LexicalPatternGroup(LexicalPatternType.Regex, "FilePathToken", syntaxLanguage.HighlightingStyles("FilePathStyle"), "[a-z]+\:\\[^\/\:\?\*\""\<\>\|\n]*", "\"""))
            tmp = lsString2.LexicalPatternGroups.Add(New LexicalPatternGroup(LexicalPatternType.Regex, "FilePathToken", syntaxLanguage.HighlightingStyles("FilePathStyle"), "\.\\[^\/\:\?\*\""\<\>\|\n]*", "\"""))
            tmp = lsString2.LexicalPatternGroups.Add(New LexicalPatternGroup(LexicalPatternType.Regex, "FilePathToken", syntaxLanguage.HighlightingStyles("FilePathStyle"), "\$[a-z]+\:[a-z]+\\[^\/\:\?\*\""\<\>\|\n]*", "\"""))
            tmp = lsString2.LexicalPatternGroups.Add(New LexicalPatternGroup(LexicalPatternType.Regex, "FilePathToken", syntaxLanguage.HighlightingStyles("FilePathStyle"), "\$[a-z]+\\[^\/\:\?\*\""\<\>\|\n]*", "\"""))


            lsString3.LexicalPatternGroups.Add(New LexicalPatternGroup(LexicalPatternType.Regex, "String", syntaxLanguage.HighlightingStyles("StringDefaultStyle"), "{WordMacro}+"))
            syntaxLanguage.LexicalStates.Add(lsString3)
            lsDefault.ChildLexicalStates.Add(lsString3)


            '
            '  Define the comments lexical state
            '
            Dim lsCommentState As New DynamicLexicalState("CommentState")
            lsCommentState.DefaultTokenKey = "CommentString"
            lsCommentState.DefaultTokenID = 18
            lsCommentState.DefaultHighlightingStyle = syntaxLanguage.HighlightingStyles("CommentDefaultStyle")

            'Define a new scope for line-comment
            Dim scopeCommentLine As New DynamicLexicalScope With {
                .StartLexicalPatternGroup = New LexicalPatternGroup(LexicalPatternType.Regex, "CommentStartToken", syntaxLanguage.HighlightingStyles("CommentDelimiterStyle"), "#(?!region(\s|\n|\z))(?!endregion(\s|\n|\z))"),
                .EndLexicalPatternGroup = New LexicalPatternGroup(LexicalPatternType.Regex, "CommentEndToken", syntaxLanguage.HighlightingStyles("CommentDelimiterStyle"), "{LineTerminatorMacro}")
            }
            scopeCommentLine.StartLexicalPatternGroup.LookBehindPattern = "(\B|\A)"
            scopeCommentLine.StartLexicalPatternGroup.TokenID = 18
            scopeCommentLine.EndLexicalPatternGroup.IsWhitespace = True
            scopeCommentLine.EndLexicalPatternGroup.TokenID = 2
            scopeCommentLine.StartLexicalPatternGroup.EndBracket = scopeCommentLine.EndLexicalPatternGroup
            scopeCommentLine.EndLexicalPatternGroup.StartBracket = scopeCommentLine.StartLexicalPatternGroup
            lsCommentState.LexicalScopes.Add(scopeCommentLine)


            ' Add URL pattern
            tmp = lsCommentState.LexicalPatternGroups.Add(New LexicalPatternGroup(LexicalPatternType.Regex, "CommentURL", syntaxLanguage.HighlightingStyles("CommentURLStyle"), "https?:// [\w\-\&\~=]+ (\. [\w\-\&\~=]+)* (/ [\w\-./?%=\&\~]*)?"))
            lsCommentState.LexicalPatternGroups(tmp).TokenID = 18


            ' Add XML doc comment tags pattern
            tmp = lsCommentState.LexicalPatternGroups.Add(New LexicalPatternGroup(LexicalPatternType.Regex, "XMLCommentTagStyle", syntaxLanguage.HighlightingStyles("CommentDelimiterStyle"), "&lt; [^\n&gt;]* [\n&gt;]"))
            lsCommentState.LexicalPatternGroups(tmp).TokenID = 18
            tmp = lsCommentState.LexicalPatternGroups.Add(New LexicalPatternGroup(LexicalPatternType.Regex, "XMLCommentEndTagToken", syntaxLanguage.HighlightingStyles("CommentDelimiterStyle"), "&lt;/ [^\n&gt;]* [\n&gt;]"))
            lsCommentState.LexicalPatternGroups(tmp).TokenID = 18


            ' Add whitespace pattern
            Dim ws As New LexicalPatternGroup(LexicalPatternType.Regex, "XMLCommentWhitespaceToken", syntaxLanguage.HighlightingStyles("CommentDelimiterStyle"), "{WhitespaceMacro}+")
            ws.IsWhitespace = True
            ws.TokenID = 20
            lsCommentState.LexicalPatternGroups.Add(ws)


            ' Add word pattern
            tmp = lsCommentState.LexicalPatternGroups.Add(New LexicalPatternGroup(LexicalPatternType.Regex, "XMLCommentWordToken", syntaxLanguage.HighlightingStyles("CommentDelimiterStyle"), "\w+"))
            lsCommentState.LexicalPatternGroups(tmp).TokenID = 18


            ' Add default comment token
            tmp = lsCommentState.LexicalPatternGroups.Add(New LexicalPatternGroup(LexicalPatternType.Regex, "XMLCommentDefaultToken", syntaxLanguage.HighlightingStyles("CommentDelimiterStyle"), "{NonLineTerminatorMacro}"))
            lsCommentState.LexicalPatternGroups(tmp).TokenID = 18


            ' Add the lexical states to the syntaxLanguage language
            syntaxLanguage.LexicalStates.Add(lsCommentState)
            lsDefault.ChildLexicalStates.Add(lsCommentState)
            lsDefault.DefaultHighlightingStyle = defaultStyle


            '
            '  Add main lexical states to the syntaxLanguage language
            '
            syntaxLanguage.LexicalStates.Add(lsDefault)
            syntaxLanguage.DefaultLexicalState = lsDefault

            ' Setup language triggers

            Dim trig1 As ActiproSoftware.SyntaxEditor.KeyPressTrigger
            ' Five key-press triggers, each limited to the default state so typing in strings or
            ' comments fires none: "." objectmember, "-" autocomplete2, "$" var, "(" args, ":"
            ' statics. Their names are the values DoTrigger and DoTrigger2 switch on.
            trig1 = New KeyPressTrigger("objectmember", False, "."c)
            trig1.ValidLexicalStates.Add(lsDefault)
            syntaxLanguage.Triggers.Add(trig1)
            trig1 = New KeyPressTrigger("autocomplete2", False, "-"c)
            trig1.ValidLexicalStates.Add(lsDefault)
            syntaxLanguage.Triggers.Add(trig1)
            trig1 = New KeyPressTrigger("var", False, "$"c)
            trig1.ValidLexicalStates.Add(lsDefault)
            syntaxLanguage.Triggers.Add(trig1)
            trig1 = New KeyPressTrigger("args", False, "("c)
            trig1.ValidLexicalStates.Add(lsDefault)
            syntaxLanguage.Triggers.Add(trig1)
            trig1 = New KeyPressTrigger("statics", False, ":"c)
            trig1.ValidLexicalStates.Add(lsDefault)
            syntaxLanguage.Triggers.Add(trig1)


            ' Caching here makes every later call return this same instance.
            Globals.syntaxlanguage = syntaxLanguage

            Return syntaxLanguage

        End Function

        ''' <summary>
        ''' Like ShowContextVariable, except that varname is passed to get-member unchanged, so it
        ''' can be any expression collected by DoTrigger2, and every item uses image index 0. A
        ''' member without Definition gets an empty description, and one without membertype is
        ''' skipped.
        ''' </summary>
        Public Sub ShowContextObject(ByVal varname As String, ByRef memberlist As IntelliPromptMemberList, ByRef editor As SyntaxEditor)
            Dim members As Collection(Of PSObject) = _parent.ExecuteSilent("get-member -input " & varname)
            If members Is Nothing Then
                Return
            End If

            memberlist.Clear()
            Dim info As String
            For Each member As PSObject In members
                info = ""
                If member.Members("Definition") Is Nothing Then
                    info = ""
                Else
                    info = IntelliPrompt.EscapeMarkupText(member.Members("Definition").Value.ToString())

                End If
                If member.Members("membertype") IsNot Nothing Then
                    Select Case member.Members("membertype").Value
                        Case PSMemberTypes.Method     '64
                            memberlist.Add(New IntelliPromptMemberListItem(member.Members("Name").Value.ToString(), 0, info))
                        Case PSMemberTypes.Property     '4
                            memberlist.Add(New IntelliPromptMemberListItem(member.Members("Name").Value.ToString(), 0, info))
                        Case PSMemberTypes.ParameterizedProperty     '512
                            memberlist.Add(New IntelliPromptMemberListItem(member.Members("Name").Value.ToString(), 0, "ParameterizedProperty: " & info))
                        Case PSMemberTypes.AliasProperty    '1
                            memberlist.Add(New IntelliPromptMemberListItem(member.Members("Name").Value.ToString(), 0, "AliasProperty: " & info))
                        Case PSMemberTypes.PropertySet
                            memberlist.Add(New IntelliPromptMemberListItem(member.Members("Name").Value.ToString(), 0, "PropertySet: " & info))
                        Case PSMemberTypes.ScriptProperty     '16
                            memberlist.Add(New IntelliPromptMemberListItem(member.Members("Name").Value.ToString(), 0, "ScriptProperty: " & info))
                        Case PSMemberTypes.NoteProperty     '8
                            memberlist.Add(New IntelliPromptMemberListItem(member.Members("Name").Value.ToString(), 0, "NoteProperty: " & info))
                    End Select
                End If
            Next
        End Sub

        ''' <summary>
        ''' True when the word contains ".", "::" or "]": "$a.b", "[Math]::" and "$x[0]" count as
        ''' complex, "$abc" does not.
        ''' </summary>
        Private Function IsComplex(ByVal c As String) As Boolean
            If c.Contains(".") Then Return True
            If c.Contains("::") Then Return True
            If c.Contains("]") Then Return True
            Return False
        End Function
		''' <summary>
		''' Reports whether code parses without errors using Parser.ParseCode: a Nothing or empty
		''' error collection gives True, and any error gives False.
		''' </summary>
		Friend Function CodeComplete(code As String) As Boolean
			Dim parsingerrors As Collection(Of PSParseError) = Parser.ParseCode(code)
			If parsingerrors Is Nothing Then Return True
			If parsingerrors.Count > 0 Then
				Return False
			End If
			Return True
		End Function

	End Class
End Namespace
