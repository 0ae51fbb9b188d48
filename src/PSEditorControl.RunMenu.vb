' Serves the menu and ribbon commands of the PowerShell editor control: print preview, running all
' or part of the script, debugger stepping and run-to-cursor, Ctrl+click on URL and path tokens,
' IntelliPrompt tip links, HTML copy, and Authenticode signing. Run and debug commands pass a
' range to Cmd_RunScript, and stepping talks to the host through _parent and shared flags in
' GlobalVars and PlusHost.main. Signing chains FindCert, which may call CreateCert, which calls
' makeTrust, and the chosen thumbprint is kept in GlobalVars.certSignature and the CertHash user
' setting so later signing skips selection. Signing works on a temp copy saved to disk, signs it
' through the host and reloads it while keeping the original filename.
Imports DevComponents.DotNetBar
Imports System.IO
Imports ActiproSoftware.SyntaxEditor
Imports PSP.Components.EditorSnapin
Imports System.Text
Imports PSP.RalleNix.PowerShell
Imports System.Windows.Forms
Imports System.Reflection
Imports System.Data.SqlClient
Imports Microsoft.SqlServer
Imports System.Xml.XPath
Imports System.Xml.Xsl
Imports System.Management.Automation
Imports System.Management.Automation.Host
Imports System.Management.Automation.Runspaces
Imports PSP.RalleNix
Imports System.Resources
Imports Microsoft.Win32

Imports System.Security.Cryptography.X509Certificates


Partial Friend Class PSEditorControl
	Inherits UserControlEditorBase



	Private Sub RunToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles RunToolStripMenuItem.Click
		' Despite the menu name, this sets up the editor's PrintSettings and opens a print preview
		' rather than running code.
		Dim s As PrintSettings = Me.SyntaxEditorMain.PrintSettings
		' Unsaved documents get the localized Untitled label; saved ones use the lowercased file
		' name, e.g. C:\Scripts\Test.PS1 gives "test.ps1" followed by the print label, date and
		' time.
		If SyntaxEditorMain.Document.Filename Is Nothing Then
			s.DocumentTitle = My.Resources.Messages.Untitled & " - " & System.DateTime.Now.ToLongDateString & " " & My.Resources.Messages.txtPrint1 & " " & System.DateTime.Now.ToLongTimeString & vbCrLf & "visit http://www.scripthost.example"
		Else
			s.DocumentTitle = System.IO.Path.GetFileName(SyntaxEditorMain.Document.Filename).ToLower & " " & My.Resources.Messages.txtPrint1 & " " & System.DateTime.Now.ToLongDateString & " " & System.DateTime.Now.ToLongTimeString & vbCrLf & "visit http://www.scripthost.example"
		End If
		' View options are copied from the editor so the preview shows margins, whitespace glyphs
		' and wrapping the same way as the screen.
		s.LineNumberMarginVisible = Me.SyntaxEditorMain.LineNumberMarginVisible
		s.WhitespaceLineEndsVisible = Me.SyntaxEditorMain.WhitespaceLineEndsVisible
		s.WhitespaceTabsVisible = Me.SyntaxEditorMain.WhitespaceTabsVisible
		s.WordWrapGlyphVisible = Me.SyntaxEditorMain.WordWrapGlyphVisible
		s.WordWrap = Me.SyntaxEditorMain.WordWrap
		' Outlining glyphs are always printed, and outlining nodes are not expanded for printing,
		' whatever the current view shows.
		s.OutliningIndicatorsVisible = True
		s.ExpandOutliningNodes = False
		s = Nothing

		Me.SyntaxEditorMain.PrintPreview()
	End Sub

	Private Sub AllToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles AllToolStripMenuItem.Click
		' The selection is collapsed before the run. TimerFocusEditor is then enabled so focus
		' returns to the editor on a later timer tick rather than during this click.
		Me.SyntaxEditorMain.SelectedView.Selection.Collapse()
		Cmd_RunScript(run_options.normal, run_range.all)
		Me.TimerFocusEditor.Enabled = True
	End Sub

	Private Sub SelectionToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles SelectionToolStripMenuItem.Click
		' An empty selection is refused here, so Cmd_RunScript receives run_range.selection only
		' when text is actually selected.
		If Me.SyntaxEditorMain.SelectedView.SelectedText = "" Then
			MessageBoxEx.Show("You did not select code to execute.", "No Selection", MessageBoxButtons.OK, MessageBoxIcon.Warning)
			Exit Sub
		End If
		Cmd_RunScript(run_options.normal, run_range.selection)
	End Sub

	Private Sub UpToHereToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles UpToHereToolStripMenuItem.Click
		' Runs from the start up to the caret. Unlike the selection command, nothing is checked
		' first because only a caret position is involved.
		Cmd_RunScript(run_options.normal, run_range.toPosition)
	End Sub

	Private Sub FromHereToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles FromHereToolStripMenuItem.Click
		Cmd_RunScript(run_options.normal, run_range.fromPosition)
	End Sub

	Private Sub Button1_Click(sender As System.Object, e As System.EventArgs)
		' Cancels any active code snippet session in the editor's IntelliPrompt.
		Me.SyntaxEditorMain.IntelliPrompt.CodeSnippets.Cancel()
	End Sub

	Private Sub UncommentToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles UncommentToolStripMenuItem.Click
		UncommentLine()
	End Sub

	Private Sub RichTextBox1_MouseDoubleClick(sender As System.Object, e As System.Windows.Forms.MouseEventArgs)
		' Only a left-button double-click brings the parent window to the front; other buttons are
		' ignored.
		If e.Button = MouseButtons.Left Then
			Me._parent.BringToFront()
		End If
	End Sub

	Private Sub RichTextBox1_TextChanged(sender As System.Object, e As System.EventArgs)

	End Sub

	Private Sub SyntaxEditorMain_ViewMouseDown(sender As System.Object, e As ActiproSoftware.SyntaxEditor.EditorViewMouseEventArgs) Handles SyntaxEditorMain.ViewMouseDown
		Try

			Dim sPath As String
			' Ctrl+left-click on a URL token, in line or block comments, opens its text through
			' the shell; a file path token opens Explorer instead. e.Cancel keeps the click from
			' also getting the editor's normal mouse-down handling.
			If Not e.HitTestResult.Token Is Nothing AndAlso e.HitTestResult.Token.Key = "CommentURL" Then
				' The DirectCast works because EditorViewMouseEventArgs derives from
				' MouseEventArgs. ModifierKeys must equal Keys.Control exactly, so
				' Ctrl+Shift+click does not open anything.
				If DirectCast(e, MouseEventArgs).Button = Windows.Forms.MouseButtons.Left And Control.ModifierKeys = Keys.Control Then
					e.Cancel = True
					' Process.Start on a URL string lets the shell open it with the default
					' handler.
					Process.Start(Me.SyntaxEditorMain.Document.GetTokenText(e.HitTestResult.Token))
					Exit Sub
				End If
				' see if we can do blockcomments, too
			ElseIf Not e.HitTestResult.Token Is Nothing AndAlso e.HitTestResult.Token.Key = "BlockCommentURLToken" Then
				If DirectCast(e, MouseEventArgs).Button = Windows.Forms.MouseButtons.Left And Control.ModifierKeys = Keys.Control Then
					e.Cancel = True
					Process.Start(Me.SyntaxEditorMain.Document.GetTokenText(e.HitTestResult.Token))
					Exit Sub
				End If
			ElseIf Not e.HitTestResult.Token Is Nothing AndAlso e.HitTestResult.Token.Key = "FilePathToken" Then


				If DirectCast(e, MouseEventArgs).Button = Windows.Forms.MouseButtons.Left And Control.ModifierKeys = Keys.Control Then



					e.Cancel = True


					sPath = Me.SyntaxEditorMain.Document.GetTokenText(e.HitTestResult.Token)

					' A path that exists as neither a file nor a directory is resolved by
					' resolve-path inside the parent host. Relative paths therefore follow the
					' host's current location, e.g. .\data.csv with host location C:\Work can
					' become C:\Work\data.csv.
					If Not IO.File.Exists(sPath) And Not IO.Directory.Exists(sPath) Then
						'if it is a relative path, resolve it
						Try
							' QuotePSLiteral keeps characters such as $ or ( in the path from
							' being evaluated by PowerShell.
							Dim s As String = _parent.ExecuteSilentReturnString("resolve-path " & QuotePSLiteral(sPath))
							' An empty result means the host could not resolve the path, so the
							' user is told and nothing is opened. An exception is only logged, and
							' sPath then stays as typed, so the checks below report it as not
							' found.
							If s = "" Then
								MessageBoxEx.Show("Unable to resolve path """ & sPath & """.", "Path not found", MessageBoxButtons.OK, MessageBoxIcon.Information)
								Exit Sub
							Else
								sPath = s
							End If
						Catch ex As Exception
							CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
						End Try
					End If

					' Directories open in their own Explorer window, while files open their folder
					' with the file selected through the /select, switch.
					If IO.Directory.Exists(sPath) Then

						Dim info As New ProcessStartInfo
						info.Arguments = sPath
						info.FileName = "explorer.exe"

						Process.Start(info)
					ElseIf IO.File.Exists(sPath) Then

						Dim info As New ProcessStartInfo
						info.Arguments = "/select," & sPath
						info.FileName = "explorer.exe"

						Process.Start(info)
					Else
						MessageBoxEx.Show("Path """ & sPath & """ not found.", "Path not found", MessageBoxButtons.OK, MessageBoxIcon.Information)
					End If


					Exit Sub
				End If
			ElseIf e.HitTestResult.Target = SyntaxEditorHitTestTarget.OutliningIndicator Then
				Dim i As Integer = e.HitTestResult.DocumentLine
			End If
		Catch ex As Exception
			' Any failure in hit-testing or launching is logged only and never shown to the user.
			CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
		End Try
	End Sub

	''' <summary>
	''' Wraps a value as a PowerShell single-quoted literal, so a command such as resolve-path
	''' receives it verbatim and no variables or subexpressions in the path are expanded.
	''' </summary>
	Friend Shared Function QuotePSLiteral(value As String) As String
		Dim sb As New StringBuilder("'")
		For Each c As Char In value
			' Each straight or typographic single quote is written twice, which inside a
			' single-quoted PowerShell string stands for one literal quote. For example, O'Brien
			' becomes 'O''Brien', and an empty value becomes ''.
			If c = "'"c OrElse c = ChrW(&H2018) OrElse c = ChrW(&H2019) OrElse c = ChrW(&H201A) OrElse c = ChrW(&H201B) Then
				sb.Append(c)
			End If
			sb.Append(c)
		Next
		sb.Append("'"c)
		Return sb.ToString()
	End Function

	Private Sub SyntaxEditorMain_KeyPress(sender As System.Object, e As System.Windows.Forms.KeyPressEventArgs) Handles SyntaxEditorMain.KeyPress
	End Sub

	Private Sub CopyAsHTMLSourceToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles CopyAsHTMLSourceToolStripMenuItem.Click

		' The clipboard is cleared first, so if the HTML export throws, the clipboard is left
		' empty rather than holding older content.
		Clipboard.Clear()
		Dim s As String = ""
		' With nothing selected the whole document is exported; otherwise only the selected range
		' is.
		If Me.SyntaxEditorMain.SelectedView.SelectedText = "" Then
			s = Me.SyntaxEditorMain.Document.GetTextAsHtml(ActiproSoftware.SyntaxEditor.HtmlExportType.Inline, LineTerminator.CarriageReturnNewline)
		Else

			Dim intOffset As Integer
			Dim intLength As Integer
			Dim textRange As ActiproSoftware.SyntaxEditor.TextRange = Me.SyntaxEditorMain.SelectedView.Selection.TextRange


			'Get the starting offset and length for the script
			intOffset = -1
			intLength = -1

			'Get the starting offset and length of the textrange from which to run a script
			intOffset = textRange.FirstOffset
			' The length is the distance between the range's offsets, e.g. FirstOffset 10 and
			' LastOffset 25 give 15 characters starting at offset 10.
			intLength = (textRange.LastOffset - textRange.FirstOffset)

			s = Me.SyntaxEditorMain.Document.GetSubstringAsHtml(ActiproSoftware.SyntaxEditor.HtmlExportType.Inline, intOffset, intLength, LineTerminator.CarriageReturnNewline) & vbCrLf
		End If
		' The pre wrapper keeps indentation and line breaks when the HTML is pasted elsewhere.
		s = "<pre>" & s & "</pre>"
		Clipboard.SetText(s)
	End Sub

	Friend Sub DoStepOver()
		' Remembers the line the host last highlighted, then puts StepOver into the shared
		' breakpoint action before the host is released. The action is in place before "exit" is
		' sent, so the paused debugger resumes with it.
		_stepover = PSP.Components.PlusHost.main.lastHighlightedLine
		GlobalVars.PSBreakPointAction = System.Management.Automation.DebuggerResumeAction.StepOver
		_parent.ReleaseHost()
		PRV_ButtonState_Step()
		' The editor stays disabled while the step runs, so the script cannot be edited under the
		' debugger.
		SyntaxEditorMain.Enabled = False
		PSP.Components.PlusHost.main._isExit = True
		' The "Current statement" layer may not exist yet, so it is cleared only when present,
		' which removes the old highlight.
		If Me.SyntaxEditorMain.Document.SpanIndicatorLayers("Current statement") IsNot Nothing Then
			Me.SyntaxEditorMain.Document.SpanIndicatorLayers("Current statement").Clear()
		End If
		_parent.RunCommand("exit")
	End Sub

	Private Sub ButtonItem21_Click_2(sender As System.Object, e As System.EventArgs) Handles ButtonItem21.Click
		DoStepOver()

	End Sub

	'Get line to which we want to debug
	Private Sub ButtonItem25_Click_1(sender As System.Object, e As System.EventArgs) Handles ButtonItem25.Click
		Cmd_DebugToCursor()
	End Sub

	Private Sub Cmd_DebugToCursor()
		Try
			' Stores the caret's display line as the debug target. If reading it fails, the error
			' is logged and _toCursor keeps its earlier value.
			_toCursor = Me.SyntaxEditorMain.Caret.DisplayDocumentPosition.Line
		Catch ex As Exception
			CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
		End Try

		' An enabled Run button means no script is running, so the debugger is switched on and the
		' whole script runs. GlobalVars._cursorCheck is raised only for the length of that call;
		' otherwise a paused script is simply continued.
		If Me.ButtonItemRun.Enabled = True Then
			Cmd_DebuggerOn()
			GlobalVars._cursorCheck = True
			Cmd_RunScript(run_options.normal, run_range.all)
			GlobalVars._cursorCheck = False
		Else
			' do a continue
			DoStepContinue()
		End If
	End Sub


	Private Sub RibbonBar2_DialogLauncherMouseDown(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles RibbonBar2.DialogLauncherMouseDown

	End Sub


	Private Sub BisHierImDebuggerAusführenToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles BisHierImDebuggerAusführenToolStripMenuItem.Click
		Cmd_DebugToCursor()
	End Sub

	Private Sub SyntaxEditorMain_DocumentAutomaticOutliningComplete(sender As System.Object, e As ActiproSoftware.SyntaxEditor.DocumentModificationEventArgs) Handles SyntaxEditorMain.DocumentAutomaticOutliningComplete

	End Sub


	Private Sub SyntaxEditorMain_IntelliPromptParameterInfoSelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles SyntaxEditorMain.IntelliPromptParameterInfoSelectedIndexChanged
		' When the parameter popup belongs to a FuncDef, changing the overload rebuilds that
		' overload's text for the current parameter index. The popup is then resized at its
		' current location so longer text fits.
		If Me.SyntaxEditorMain.IntelliPrompt.ParameterInfo.Visible = True And TypeOf Me.SyntaxEditorMain.IntelliPrompt.ParameterInfo.Context Is PSP.Components.EditorSnapin.FuncDef Then
			Me.SyntaxEditorMain.IntelliPrompt.ParameterInfo.Info(SyntaxEditorMain.IntelliPrompt.ParameterInfo.SelectedIndex) = TypeLib.GetQuickInfoForFunctionDeclaration(SyntaxEditorMain, Me.SyntaxEditorMain.IntelliPrompt.ParameterInfo.Context, SyntaxEditorMain.IntelliPrompt.ParameterInfo.ParameterIndex, SyntaxEditorMain.IntelliPrompt.ParameterInfo.SelectedIndex)
			Me.SyntaxEditorMain.IntelliPrompt.ParameterInfo.MeasureAndResize(SyntaxEditorMain.IntelliPrompt.ParameterInfo.Bounds.Location)
		End If
	End Sub

	Private Sub SyntaxEditorMain_IntelliPromptTipLinkClick(sender As System.Object, e As ActiproSoftware.SyntaxEditor.IntelliPromptTipLinkClickEventArgs) Handles SyntaxEditorMain.IntelliPromptTipLinkClick
		Try

			' Links are dispatched by prefix: F1: opens help, wmi: inserts text, the search
			' prefixes and msdn: open a web page, and anything else shows a placeholder message.
			If e.HRef.StartsWith("F1:") Then
				Me.SyntaxEditorMain.IntelliPrompt.MemberList.Abort()
				Try
					' Substring(3) strips the "F1:" prefix, e.g. "F1:Get-Item" gives the topic
					' "Get-Item".
					Dim sLink As String = e.HRef.Substring(3)
					GlobalVars._mainapp.ShowHelpForTopic(sLink)
				Catch ex As Exception
					CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
				End Try

				Exit Sub
			ElseIf e.HRef.StartsWith("wmi:") Then

				Dim sTextToInsert As Object = e.HRef.Substring(4)

				Dim t As TokenBase
				' Using the typing information, insert something and let words fit into
				' the space character easily
				t = Me.SyntaxEditorMain.SelectedView.GetCurrentToken
				' The token IDs steer which token's range gets replaced. If the current token's ID
				' is not 0, the stream steps back one token; when that token has ID 1, it reads
				' forward once, or twice if the next token is also ID 1.
				If t.ID <> 0 Then
					Dim ts As TokenStream = Me.SyntaxEditorMain.Document.GetTokenStream(t)
					t = ts.ReadReverse
					If t.ID = 1 Then
						t = ts.Read
						If t.ID = 1 Then
							t = ts.Read
						End If
					End If
				End If
				' The text in the chosen token's range is replaced by the link payload.
				Me.SyntaxEditorMain.Document.ReplaceText(DocumentModificationType.Insert, New TextRange(t.StartOffset, t.EndOffset), sTextToInsert)
				Me.Focus()
				' DoEvents lets focus and the insertion be processed before the autocomplete2
				' trigger reopens the member list.
				System.Windows.Forms.Application.DoEvents()
				Dim ss As String = "autocomplete2"
				languageHelper.DoTrigger(ss, Me.SyntaxEditorMain, _memberlist, "", "")
				Exit Sub
			ElseIf e.HRef.StartsWith("search:") Then
				System.Windows.Forms.Application.DoEvents()
				_memberlist.Complete()
				Dim sLink As String = e.HRef.Substring(7)
				' The text is split at its last dot, e.g. "System.Net.WebClient" searches for
				' "System.Net+WebClient+new-object+powershell". If there is no dot, or the text
				' starts with one, nothing is opened.
				Dim iPos As Integer = sLink.LastIndexOf(".")
				If iPos > 0 Then
					Dim foo As String = "http://www.google.com/search?q=" & sLink.Substring(0, iPos) & "+" & sLink.Substring(iPos + 1) & "+new-object+powershell"
					System.Diagnostics.Process.Start(foo)
					Exit Sub
				End If
			ElseIf e.HRef.StartsWith("searchStatic:") Then
				System.Windows.Forms.Application.DoEvents()
				_memberlist.Complete()
				Dim sLink As String = e.HRef.Substring(13)
				Dim iPos As Integer = sLink.LastIndexOf(".")
				If iPos > 0 Then
					' Builds a static-member query, e.g. "System.Math.Round" becomes
					' "[System.Math]::Round+powershell".
					Dim foo As String = "http://www.google.com/search?q=[" & sLink.Substring(0, iPos) & "]::" & sLink.Substring(iPos + 1) & "+powershell"
					System.Diagnostics.Process.Start(foo)
					Exit Sub
				End If

			ElseIf e.HRef.StartsWith("msdn:") Then

				System.Windows.Forms.Application.DoEvents()
				_memberlist.Complete()

				Dim sLink As Object = e.HRef.Substring(5)
				Dim foo As String = "http://msdn.microsoft.com/en-us/library/" & sLink & ".aspx"
				' The URL is lowercased first, so the replacements below match lowercase names.
				' Internal host type names are mapped to their public host types, object[] becomes
				' array, and the host colour members go to the PrivateData page.
				foo = foo.ToLower.Replace("system.management.automation.internal.host.internalhostrawuserinterface", "system.management.automation.host.pshostrawuserinterface")
				foo = foo.Replace("system.management.automation.internal.host.internalhost", "system.management.automation.host.pshost")
				foo = foo.Replace("object[]", "array")
				If foo.ToLower.Contains("psp.rallenix.powershell.psplushost+plushostcolor.") Then
					foo = "http://msdn.microsoft.com/en-us/library/system.management.automation.host.pshost.privatedata.aspx"
				End If

				System.Diagnostics.Process.Start(foo)
				Exit Sub

			ElseIf e.HRef.StartsWith("searchCmdlet:") Then
				System.Windows.Forms.Application.DoEvents()
				_memberlist.Complete()

				Dim sLink As Object = e.HRef.Substring(13)
				Dim foo As String = "http://www.google.com/search?q=" & sLink & "+powershell"
				System.Diagnostics.Process.Start(foo)
				Exit Sub
			Else
				' Unknown prefixes only show a placeholder message.
				MessageBoxEx.Show("This could open a more detailed help window or redirect to some reference web site")
				Exit Sub
			End If
		Catch ex As Exception
			CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
		End Try
	End Sub

	Private Sub SyntaxEditorMain_TokenMouseEnter(sender As System.Object, e As ActiproSoftware.SyntaxEditor.EditorViewMouseEventArgs) Handles SyntaxEditorMain.TokenMouseEnter
	End Sub

	Private Sub SyntaxEditorMain_TokenMouseLeave(sender As System.Object, e As ActiproSoftware.SyntaxEditor.EditorViewMouseEventArgs) Handles SyntaxEditorMain.TokenMouseLeave
	End Sub

	Private Sub ButtonItem14_Click(sender As System.Object, e As System.EventArgs) Handles ButtonItemSignScript.Click
		Dim r As System.Collections.ObjectModel.Collection(Of PSObject) = Nothing

		' The encoding is tested by display-name substring, e.g. "Unicode (Big-Endian)" matches
		' and signing stops.
		If Me.Encoding.EncodingName.Contains("Big-Endian") Or Me.Encoding.EncodingName.Contains("UTF-32") Then
			MessageBoxEx.Show("UTF-16 (Big-Endian) and UTF-32 can't be code signed. Convert your script to Default ANSI, UTF-16 (Little-Endian) or UTF-8.", "Code Signing", MessageBoxButtons.OK, MessageBoxIcon.Warning)
			Exit Sub
		End If


		' The count is of characters after trimming, so a script holding only "  ab  " is refused.
		If Me.SyntaxEditorMain.Text.Trim.Length < 4 Then
			MessageBoxEx.Show("Data is smaller than 4 bytes in size, must be at least 4 bytes in order to be digitally signed.", "Code Signing", MessageBoxButtons.OK, MessageBoxIcon.Warning)
			Exit Sub
		End If

		Dim s As String

		' A thumbprint is needed before signing. If FindCert ends without one, for example because
		' the dialog was cancelled, signing stops quietly.
		If GlobalVars.certSignature = "" Then
			FindCert()
		End If

		If GlobalVars.certSignature = "" Then
			Exit Sub
		End If
		Dim sSaveFileName As String = GlobalData.GetTempScriptName(".SignScript", ".ps1")

		' The original filename is captured before SaveFile and restored after reloading, so the
		' editor keeps pointing at the user's file rather than the temp copy.
		Dim OrigFilenName As String = Me.SyntaxEditorMain.Document.Filename
		Me.SyntaxEditorMain.Document.SaveFile(sSaveFileName, Me.Encoding, LineTerminator.CarriageReturnNewline)

		' The certificate is chosen by thumbprint from cert:\currentuser\my. Single quotes in the
		' server and path are doubled so they stay inside the quoted arguments, and the timestamp
		' branch also asks for the whole chain.
		If UserSettingValues.GetUserSettingBoolean(UserSettingValues.settingprops.UseTimestampServer) Then
			' with timestamper server
			s = "set-authenticodesignature -certificate (Get-Childitem cert:\currentuser\my\" & GlobalVars.certSignature & ") -IncludeChain All -timeStampServer '" & UserSettingValues.GetUserSettingString(UserSettingValues.settingprops.TimestampServer).Trim().Replace("'", "''") & "' -filepath '" & sSaveFileName.Replace("'", "''") & "'"
		Else
			' no timestamper server
			s = "set-authenticodesignature -certificate (Get-Childitem cert:\currentuser\my\" & GlobalVars.certSignature & ") -filepath '" & sSaveFileName.Replace("'", "''") & "'"
		End If

		r = _parent.ExecuteSilent(s)
		' No result means the cmdlet failed. Otherwise the first result is a Signature, and a
		' missing TimeStamperCertificate while timestamping is on means the server did not stamp
		' it.
		If r Is Nothing OrElse r.Count = 0 Then
			MessageBoxEx.Show("Code signing failed. Check that you are using a valid certificate and/or timestamp server", "Code Signing", MessageBoxButtons.OK, MessageBoxIcon.Error)
		Else
			Dim sig As Signature = r(0).BaseObject
			If sig.TimeStamperCertificate Is Nothing AndAlso UserSettingValues.GetUserSettingBoolean(UserSettingValues.settingprops.UseTimestampServer) Then
				MessageBoxEx.Show("Code signing succeeded but the timestamp server you defined in Settings->Options->Editor is not valid." & vbNewLine & vbNewLine & _
					"The authenticode signature is still valid but a TimeStamperCertificate was not applied. Check your Code signing settings in Settings->Options->Editor before code signing again.", "Code Signing", MessageBoxButtons.OK, MessageBoxIcon.Warning)
			End If
		End If
		' Reloading the signed temp file brings the signature block into the editor. Marking the
		' document modified leaves the user to save the signed text to their own file.
		Me.SyntaxEditorMain.Document.LoadFile(sSaveFileName, GlobalData.DetectEncoding(sSaveFileName))
		Me.SyntaxEditorMain.Document.Filename = OrigFilenName
		Me.SyntaxEditorMain.Document.Modified = True

	End Sub

	Private Sub ButtonItem18_Click(sender As System.Object, e As System.EventArgs) Handles ButtonItem18.Click
		FindCert()

	End Sub
	Public Sub FindCert()

		' The same OID is passed to makecert with -eku in CreateCert, so certificates created
		' there match this filter.
		Dim sEnhancedKeyUsage As String = "1.3.6.1.5.5.7.3.3"

		Dim store As New X509Store("MY", StoreLocation.CurrentUser)
		' OpenExistingOnly keeps a missing store from being created. The collection read before
		' Close is what gets searched.
		store.Open(OpenFlags.OpenExistingOnly)
		Dim certs As X509Certificate2Collection = store.Certificates
		store.Close()

		' With validOnly False, certificates that fail chain validation are still offered.
		Dim signingCerts As X509Certificate2Collection = certs.Find(X509FindType.FindByApplicationPolicy, sEnhancedKeyUsage, False)
		If signingCerts.Count = 0 Then
			Dim r As DialogResult = MessageBoxEx.Show("You do not have a valid code signing certificate installed. Do you want to create one now?", "Create Certificate?", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
			' If the user declines, signingCerts stays empty and the selection dialog below opens
			' with no entries.
			If r = Windows.Forms.DialogResult.Yes Then
				'create new certificate
				CreateCert()
				store.Open(OpenFlags.OpenExistingOnly)
				certs = store.Certificates
				store.Close()

				signingCerts = certs.Find(X509FindType.FindByApplicationPolicy, sEnhancedKeyUsage, False)
				If signingCerts.Count = 0 Then
					Exit Sub ' nope, nothing got created
				End If
			End If
		End If

		Dim scollection As X509Certificate2Collection = X509Certificate2UI.SelectFromCollection(signingCerts, "Codesigning Certificate", "Select a certificate to sign your script", X509SelectionFlag.SingleSelection)

		' A cancelled selection leaves certSignature unchanged. A chosen certificate's thumbprint
		' is kept for this session and saved in the CertHash setting.
		If scollection.Count = 0 Then
			Exit Sub
		End If

		GlobalVars.certSignature = scollection(0).GetCertHashString
		UserSettingValues.SetUserSettingString(UserSettingValues.settingprops.CertHash, GlobalVars.certSignature)
	End Sub

	Private Function CreateCert() As X509Certificate

		Dim certname As String = "PowerShell Test Certificate"
		Try
			' InputBox returns an empty string when cancelled, so a cancelled or blank name
			' returns Nothing.
			certname = InputBox("Your name?", "Certificate Name", certname)
			' Double quotes are removed because the name is embedded in the quoted -n argument.
			certname = certname.Replace("""", "")
			If certname.Trim = "" Then
				Return Nothing
			End If

		Catch ex As Exception
			Return Nothing
		End Try

		Dim args As String

		' The options ask for a self-signed certificate (-r) with an exportable key (-pe), this
		' usage OID, stored in the user's My store with SHA-1.
		args = "-pe -r -n ""CN=" & certname & """ -eku 1.3.6.1.5.5.7.3.3 -ss ""my"" -a sha1"
		Dim sFileName As String
		sFileName = System.IO.Path.Combine(FolderFactory.GetFolder(FolderFactory.FolderType.InternalApp), "makecert.exe")

		If Not IO.File.Exists(sFileName) Then
			MessageBoxEx.Show("Unable to find makecert.app at """ & sFileName & """", "Create Certificate", MessageBoxButtons.OK, MessageBoxIcon.Error)
			Return Nothing
		End If

		If System.IO.File.Exists(sFileName) Then
			Dim info As New ProcessStartInfo
			info.Arguments = args
			info.FileName = sFileName
			info.WindowStyle = ProcessWindowStyle.Hidden
			info.CreateNoWindow = True
			' The wait cursor covers the blocking WaitForExit. The exit code is not read; success
			' is judged by finding the certificate afterwards.
			Me.Cursor = Cursors.WaitCursor
			Dim p As Process = Process.Start(info)
			p.WaitForExit()
			Me.Cursor = Cursors.Default

		End If

		' try to read it
		Dim store As New X509Store("MY", StoreLocation.CurrentUser)
		store.Open(OpenFlags.OpenExistingOnly)
		Dim certs As X509Certificate2Collection = store.Certificates
		store.Close()

		' Place all certificates in an X509Certificate2Collection object.
		Dim signingCerts As X509Certificate2Collection = certs.Find(X509FindType.FindByIssuerDistinguishedName, "CN=" & certname, False)
		If signingCerts.Count > 0 Then
			' With several certificates of the same name, the most recently issued one is taken.
			Dim newest As X509Certificate2 = signingCerts(0)
			For Each c As X509Certificate2 In signingCerts
				If c.NotBefore > newest.NotBefore Then
					newest = c
				End If
			Next

			' The chosen certificate is trusted before it is returned, so callers get a
			' certificate that is already in both trust stores.
			makeTrust(newest)


			Return newest
		End If

		Return Nothing
	End Function
	Private Sub makeTrust(cert As X509Certificate)
		Try
			' Adding to the user's Root and TrustedPublisher stores makes the self-signed
			' certificate chain to a trusted root and be listed as a trusted publisher. If the
			' Root step throws, the publisher step is skipped and the error is shown.
			Dim store As New X509Store("Root", StoreLocation.CurrentUser)
			store.Open(OpenFlags.ReadWrite)
			store.Add(cert)
			store.Close()

			store = New X509Store("TrustedPublisher", StoreLocation.CurrentUser)
			store.Open(OpenFlags.ReadWrite)
			store.Add(cert)
			store.Close()

		Catch ex As Exception
			MessageBoxEx.Show(ex.Message, "Make Trust", MessageBoxButtons.OK, MessageBoxIcon.Error)
		End Try
	End Sub

	Private Sub ButtonItem26_Click(sender As System.Object, e As System.EventArgs) Handles ButtonItem26.Click

		' Creating here does not select the certificate for signing, because only FindCert sets
		' certSignature. Nothing is shown if creation was cancelled or the certificate was not
		' found.
		Dim newcert As X509Certificate = CreateCert()

		If Not newcert Is Nothing Then
			X509Certificate2UI.DisplayCertificate(newcert)
		End If

	End Sub

End Class
