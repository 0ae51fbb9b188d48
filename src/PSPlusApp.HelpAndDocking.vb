' Saves editor documents, shows the help window and keeps the docking UI in step with the main
' form. Save picks a destination for the document. A quick-click document tagged "~{" goes to the
' system explorer. Other quick-click documents go to the quick-click library. Anything else goes
' to disk through a file dialog when needed, with optional Authenticode signing and a reload.
' SaveAPI does the library and disk parts without a dialog. F1 runs DoF1, which builds a topic
' from the current line for ShowHelpForTopic, which opens the single help form through
' ShowHelpWindow and then navigates it. Dock event handlers arm the console size timer, sync
' view-menu checks and persist the layout to the _designdata file.
Imports ActiproSoftware.SyntaxEditor.Addons.DotNet
Imports System.Reflection
Imports System.Resources
Imports System.Xml
Imports System.IO
Imports System.Text
Imports PSP.Components
Imports DevComponents.DotNetBar
Imports DevComponents.DotNetBar.Rendering
Imports ActiproSoftware.SyntaxEditor
Imports System.Runtime.InteropServices
Imports System.Net.Mail
Imports System.CodeDom.Compiler
Imports Microsoft.CSharp
Imports System.Management.Automation
Imports System.Management.Automation.Host
Imports PSP.Modules
Imports System.Data.SqlClient
Imports System.Management.Automation.Runspaces
Imports System.Management.Automation.Remoting
Imports System.Security.AccessControl
Imports System.Security
Imports System.Data.Sql
Imports System.Data.SqlClient.SqlConnection
Imports System.Data.SqlClient.SqlDataReader
Imports System.Data.SqlClient.SqlCommand
Imports System.Management


Partial Friend Class PSPlusApp
    Inherits DevComponents.DotNetBar.Office2007RibbonForm

    ''' <summary>
    ''' Returns True only after a successful write. It returns False when the document is executing,
    ''' when the dialog is cancelled or on any error, and only the error paths fill message. With
    ''' alwaysAsk the file dialog is shown even for a document that already has a path or a
    ''' quick-click origin, which is how Save As is served.
    ''' </summary>
    Public Function Save(ByVal title As String, ByVal syntaxeditor1 As SyntaxEditor, ByVal item As DevComponents.DotNetBar.DockContainerItem, ByVal editor As UserControlEditorBase, ByVal alwaysAsk As Boolean, ByRef message As String) As Boolean
        Try
            Dim quickclick As Boolean = GlobalData.CheckQuickClick(syntaxeditor1)
            If TypeOf editor Is PSEditorControl Then
                Dim pseditor As PSEditorControl = CType(editor, PSEditorControl)
                ' Refuses to save while pseditor.isRunning, so the file being executed in the
                ' debugger is not rewritten during the run.
                If pseditor.isRunning Then
                    meMessageBox("This document is currently executing in the debugger. Please wait until the script finishes or cancel execution first.", "Debugger Active", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1, False)
                    Return False
                End If
            End If

            Dim filename As String = syntaxeditor1.Document.Filename
            ' A document never saved has no Filename. Turning Nothing into "" lets the later ""
            ' comparisons choose between the dialog and a direct save.
            If filename Is Nothing Then filename = ""

            ' Documents whose key (Document.Tag, set when a task is opened in the editor) starts
            ' with "~{" are stored in the system explorer, not on disk. A Save As (alwaysAsk) skips
            ' this branch and goes to the file dialog.
            If quickclick AndAlso syntaxeditor1.Document.Tag.ToString.StartsWith("~{") And alwaysAsk = False Then
                Try
                    If TypeOf editor Is PSEditorControl Then
                        Dim pseditor As PSEditorControl = CType(editor, PSEditorControl)
                        pseditor.SaveDocuemntSetting()
                    End If
                    'insert to module browser
                    Dim splitquickpath As String() = editor.QCPath.Split(New String() {"||"}, StringSplitOptions.None)
                    SystemExplorer.InsertScript(splitquickpath(0), splitquickpath(1), syntaxeditor1.Document.Text)
                    syntaxeditor1.Document.Modified = False
                    Return True
                Catch ex As Exception
                    message = ex.Message
                    CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
                    Return False
                End Try
            End If

            If quickclick = True And alwaysAsk = False Then 'save a quickclick
                Try
                    If TypeOf editor Is PSEditorControl Then
                        Dim pseditor As PSEditorControl = CType(editor, PSEditorControl)
                        pseditor.SaveDocuemntSetting()
                    End If
                    ' The library stores the script under the node given by nodeIndex, QCPath and
                    ' nodeFullPath. The buffer is also written to its current Filename with
                    ' Newline endings, unlike the CRLF used for disk saves below.
                    QuickClickLibrary.InsertScript(editor.nodeIndex, editor.QCPath, editor.nodeFullPath, editor)
                    syntaxeditor1.Document.SaveFile(syntaxeditor1.Document.Filename, LineTerminator.Newline)
                    syntaxeditor1.Document.Modified = False
                    Return True
                Catch ex As Exception
                    message = ex.Message
                    CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
                    Return False
                End Try
            End If

            ' For Save As on a quick-click document, clearing filename keeps the dialog from
            ' proposing that file's name or folder, so the proposed name comes from the tab text
            ' instead.
            If quickclick = True Then
                filename = ""
            End If
            If filename = "" Or alwaysAsk = True Then
                Dim ty As String = editor.GetDocType
                Dim splfilter = Split(PlusHost.main._filtertext, "|")
                Dim index As Integer = 0
                Dim found As Boolean = False
                ' _filtertext alternates description and pattern entries, so odd indices hold
                ' patterns. The loop starts at 3, skipping the first pair, and turns a matching
                ' pattern position into the dialog's 1-based FilterIndex. For
                ' "Text|*.txt|Scripts|*.ps1;*.psm1" with ty ".psm1", fil 3 matches and index is
                ' (3+1)/2 = 2. With no match, index stays 0.
                For fil = 3 To splfilter.Length - 1 Step 2
                    Dim sfil = Split(splfilter(fil), ";")
                    For x = 0 To sfil.Length - 1
                        ' One entry may hold several patterns split on ";". Each is compared
                        ' case-insensitively with "*" plus the document type, so "*.PS1" matches
                        ' ".ps1".
                        If sfil(x).ToLower = "*" & ty.ToLower Then
                            index = (fil + 1) / 2
                            found = True
                            Exit For
                        End If
                        If found Then Exit For
                    Next
                Next
                With SaveFileDialog1
                    .AddExtension = True
                    .CheckPathExists = True
                    .DefaultExt = ty
                    If filename <> "" Then
                        .FileName = filename
                    Else
                        If item IsNot Nothing Then
                            ' A trailing "*" on the tab text is stripped before it becomes the
                            ' proposed name, so "Script1.ps1*" is offered as "Script1.ps1".
                            If item.Text.EndsWith("*") Then
                                .FileName = item.Text.Substring(0, Len(item.Text) - 1)
                            Else
                                .FileName = item.Text
                            End If
                        Else
                            ' Without a tab item, the proposed name is the Untitledtxt3 resource
                            ' text followed by the document type.
                            .FileName = My.Resources.Messages.Untitledtxt3 & ty
                        End If
                    End If
                    .Filter = PlusHost.main._filtertext
                    .FilterIndex = index
                    .OverwritePrompt = True
                    .RestoreDirectory = True
                    If ty = ".psm1" Or ty = ".psd1" Then
                        ' Module files whose proposed name contains "Untitled" start in
                        ' Documents\WindowsPowerShell\Modules. The user is offered to create that
                        ' folder if it is missing, and any failure there is ignored so the dialog
                        ' still opens.
                        If .FileName.Contains("Untitled") Then
                            .InitialDirectory = System.IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments), "WindowsPowerShell\Modules")
                            Try
                                If Not System.IO.Directory.Exists(.InitialDirectory) Then
                                    If MessageBoxEx.Show("The user directory for Windows Powershell Modules does not exist yet. Do want to create it now?", "Save Module", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                                        System.IO.Directory.CreateDirectory(.InitialDirectory)
                                    End If
                                End If
                            Catch ex As Exception
                            End Try
                        Else
                            If filename <> "" Then
                                .InitialDirectory = System.IO.Path.GetDirectoryName(filename)
                            End If
                        End If
                    ElseIf ty = ".snippet" Then
                        If filename = "" Then
                            .InitialDirectory = FolderFactory.GetFolder(FolderFactory.FolderType.SnippetUser)
                        Else
                            .InitialDirectory = System.IO.Path.GetDirectoryName(filename)
                        End If

                    Else
                        If filename <> "" Then
                            .InitialDirectory = System.IO.Path.GetDirectoryName(filename)
                        End If
                    End If
                    .ShowHelp = False
                    .Title = title
                    .ValidateNames = True
                    ' Cancelling the dialog returns False and leaves message unchanged.
                    If .ShowDialog <> Windows.Forms.DialogResult.OK Then
                        Return False
                    End If
                    filename = .FileName
                End With
            End If


            If filename <> "" Then
                Try
                    ' XML and .psc1 files are always written as UTF-8 whatever editor.Encoding
                    ' says. The other disk branches use editor.Encoding, and all of them write
                    ' CRLF line endings.
                    If filename.ToLower.EndsWith(".xml") Or filename.ToLower.EndsWith(".psc1") Then
                        syntaxeditor1.Document.SaveFile(filename, System.Text.Encoding.UTF8, LineTerminator.CarriageReturnNewline)
                    ElseIf (filename.ToLower.EndsWith(".ps1") Or filename.ToLower.EndsWith(".psm1")) AndAlso GetUserSettingBoolean(settingprops.CertOnSave) AndAlso certSignature <> "" Then
                        'Among other things, this will resolve certificate path issues when coipying files to remote management locations. 
                        'The certificate root will always be persisted in these files.
                        syntaxeditor1.Document.SaveFile(filename, editor.Encoding, LineTerminator.CarriageReturnNewline)
                        ' Signing runs only for .ps1/.psm1 files, when CertOnSave is on and
                        ' certSignature is non-empty; certSignature is appended to the current
                        ' user's personal certificate store path. The file is saved first because
                        ' Set-AuthenticodeSignature works on the file on disk. Single quotes in
                        ' the path are doubled to stay valid inside the PowerShell single-quoted
                        ' string. The reload brings the signature block the cmdlet writes into the
                        ' buffer.
                        Dim sigCommand As String = "set-authenticodesignature -certificate (Get-Childitem cert:\currentuser\my\" & certSignature & ") -filepath '" & filename.Replace("'", "''") & "'"
                        ExecuteSilent(sigCommand)
                        syntaxeditor1.Document.LoadFile(filename, DetectEncoding(filename))
                    ElseIf filename.ToLower.EndsWith(".snippet") Then
                        ' Snippet files are written by the snippet editor itself, so editor must
                        ' be an EditorSnippets here or the cast throws into the Catch.
                        CType(editor, EditorSnippets).SaveSnippet(filename)
                    Else
                        syntaxeditor1.Document.SaveFile(filename, editor.Encoding, LineTerminator.CarriageReturnNewline)
                    End If
                    ' After any disk save the quick-click link is cleared (nodeIndex -1, empty
                    ' paths), so the editor no longer carries the library node it came from.
                    editor.nodeFullPath = ""
                    editor.nodeIndex = -1
                    editor.QCPath = ""
                    syntaxeditor1.Document.Filename = filename
                    If TypeOf editor Is PSEditorControl Then
                        Dim pseditor As PSEditorControl = CType(editor, PSEditorControl)
                        pseditor.SaveDocuemntSetting()
                    End If
                    syntaxeditor1.Document.Modified = False
                    Dim filenamex As String = System.IO.Path.GetFileName(filename)
                    ' Names over 40 characters are cut to the first 32, "..." and the last 8. A
                    ' 50-character name therefore becomes 43 characters and keeps its ending
                    ' visible.
                    If filenamex.Length > 40 Then
                        filenamex = filenamex.Substring(0, 32) & "..." & filenamex.Substring(filenamex.Length - 8, 8)
                    End If
                    If item IsNot Nothing Then item.Text = filenamex
                    ' _usedscriptnames is keyed by the editor's temp name and from here on maps to
                    ' the shortened display name.
                    _usedscriptnames.Item(editor._mytempname) = filenamex
                    Dim encodingText As String
                    ' Any encoding whose name contains "Western" is shown as "Default" in the
                    ' tooltip. Others show their full EncodingName.
                    If editor.Encoding.EncodingName.Contains("Western") Then
                        encodingText = "Default"
                    Else
                        encodingText = editor.Encoding.EncodingName
                    End If
                    ' "\n" is two literal characters in VB, so Replace turns each backslash
                    ' followed by "n" into two backslashes and "n". A path such as C:\new
                    ' therefore appears as C:\\new in the tooltip.
                    If item IsNot Nothing Then item.Tooltip = "Encoding:" & encodingText & vbCrLf & filename.Replace("\n", "\\n")
                    AddToRecent(filename)
                    ' SavedFileName is reached through the type, so it is Shared and holds the
                    ' last file saved by any editor.
                    PSEditorControl.SavedFileName = filename
                Catch ex As Exception
                    CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
                    message = ex.Message
                    Return False
                End Try
                Return True
            End If
            Return False
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
            message = ex.Message
            Return False
        End Try
    End Function

    'Save the editor buffer without asking if the file changed ext
    Public Sub SaveAPI(ByVal title As String, ByVal syntaxeditor1 As SyntaxEditor, ByVal item As DevComponents.DotNetBar.DockContainerItem, ByVal editor As UserControlEditorBase)
        ' Unlike Save, this never shows a dialog and has no debugger check, no system-explorer
        ' branch and no exception handling, so errors reach the caller. A document that is not
        ' quick-click and has no Filename is left unsaved.
        Dim filename As String = syntaxeditor1.Document.Filename
        If filename Is Nothing Then filename = ""
        Dim quickclick As Boolean = GlobalData.CheckQuickClick(syntaxeditor1)
        If quickclick Then 'save a quickclick
            If TypeOf editor Is PSEditorControl Then
                Dim pseditor As PSEditorControl = CType(editor, PSEditorControl)
                pseditor.SaveDocuemntSetting()
            End If
            syntaxeditor1.Document.Modified = False
            QuickClickLibrary.InsertScript(editor.nodeIndex, editor.QCPath, editor.nodeFullPath, editor)
        ElseIf filename <> "" Then
            If filename.ToLower.EndsWith(".xml") Or filename.ToLower.EndsWith(".psc1") Then
                syntaxeditor1.Document.SaveFile(filename, System.Text.Encoding.UTF8, LineTerminator.CarriageReturnNewline)
            ElseIf (filename.ToLower.EndsWith(".ps1") Or filename.ToLower.EndsWith(".psm1")) AndAlso GetUserSettingBoolean(settingprops.CertOnSave) AndAlso certSignature <> "" Then
                'Among other things, this will resolve certificate path issues when coipying files to remote management locations. 
                'The certificate root will always be persisted in these files.
                syntaxeditor1.Document.SaveFile(filename, editor.Encoding, LineTerminator.CarriageReturnNewline)
                Dim sigCommand As String = "set-authenticodesignature -certificate (Get-Childitem cert:\currentuser\my\" & certSignature & ") -filepath '" & filename.Replace("'", "''") & "'"
                ExecuteSilent(sigCommand)
                syntaxeditor1.Document.LoadFile(filename, DetectEncoding(filename))
            ElseIf filename.ToLower.EndsWith(".snippet") Then
                CType(editor, EditorSnippets).SaveSnippet(filename)
            Else
                syntaxeditor1.Document.SaveFile(filename, editor.Encoding, LineTerminator.CarriageReturnNewline)
            End If
            editor.nodeFullPath = ""
            editor.nodeIndex = -1
            editor.QCPath = ""
            syntaxeditor1.Document.Filename = filename
            If TypeOf editor Is PSEditorControl Then
                Dim pseditor As PSEditorControl = CType(editor, PSEditorControl)
                pseditor.SaveDocuemntSetting()
            End If
            syntaxeditor1.Document.Modified = False
            Dim filenamex As String = System.IO.Path.GetFileName(filename)
            If filenamex.Length > 40 Then
                filenamex = filenamex.Substring(0, 32) & "..." & filenamex.Substring(filenamex.Length - 8, 8)
            End If
            ' item is used without a Nothing check, so callers saving a disk document must pass
            ' its dock tab. The tooltip leaves out the encoding line that Save adds, and neither
            ' _usedscriptnames nor SavedFileName is updated.
            item.Text = filenamex
            item.Tooltip = filename.Replace("\n", "\\n")
            AddToRecent(filename)
        End If

    End Sub

    Private Sub WebHelp1_eNavigated(ByVal url As String) Handles WebHelp1.eNavigated
        ' URLs up to 25 characters are shown as they are. Longer ones lose any scheme prefix and
        ' any compiled-help prefix up to "::/", then, if still over 25 characters, become the
        ' first 11 characters, "...", and the last 11, which is 25 characters.
        If url.Length > 25 Then
            If url.Contains("//") Then
                url = url.Substring(url.IndexOf("//") + 2)
            End If
            If url.Contains("::/") Then
                url = url.Substring(url.IndexOf("::/") + 3)
            End If
            If url.Length > 25 Then
                url = url.Substring(0, 11) & "..." & url.Substring(url.Length - 11, 11)
            End If
        End If
        DockContainerItemWeb.Text = url
    End Sub

    ''' <summary>
    ''' Creates the help form on first use or after it was disposed. ShowHelpPage calls back into
    ''' this method, which then takes the existing-form path because helpform is already set.
    ''' </summary>
    Friend Sub ShowHelpWindow()
        If helpform Is Nothing OrElse helpform.IsDisposed Then
            helpform = New LearningCenter(Me)
            Me.Cursor = Cursors.WaitCursor
            helpform.WebHelp1.DoInit()
            Me.Cursor = Cursors.Default
            ShowHelpPage(PSPhelpfilePath, helpLearningCenterPage)
            helpform.changeTitle(helpLearningCenterTitle)
            helpform.ShowHideItem(True)
            helpform.Show()
            helpform.ChangeTopMost(False)
            helpform.WebHelp1.TextBoxXSearch.Focus()
            Return
        End If

        ' For an existing form, TopMost is turned on around Show to bring the form in front of
        ' other windows. It is set back afterwards if it was off.
        Dim tmp As Boolean = helpform.TopMost

        If tmp = False Then
            helpform.TopMost = True
        End If
        Try
            If helpform.WindowState = FormWindowState.Minimized Then
                helpform.WindowState = FormWindowState.Normal
            End If
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        End Try

        helpform.changeTitle(helpLearningCenterTitle)
        helpform.ShowHideItem(True)
        helpform.Show()
        If tmp = False Then
            helpform.TopMost = False
        End If
        helpform.WebHelp1.TextBoxXSearch.Focus()
    End Sub

    ''' <summary>
    ''' Re-enters itself on the UI thread when called from another thread, because the help form is
    ''' created and shown from here.
    ''' </summary>
    Private Sub DoF1()
        If InvokeRequired Then
            Invoke(New _DoF1(AddressOf DoF1))
            Return
        End If
        Try
            ' GetCurrentLine returns two strings. The topic is the last space-separated word of
            ' the first joined to the first word of the second, with tabs counting as spaces. For
            ' example, "$a = Get-Chi" and "lditem -Path" give " Get-Chi" and "lditem", which
            ' ShowHelpForTopic trims to "Get-Childitem".
            Dim dotTopic As String() = PlusHost1.GetCurrentLine()
            Dim verbText As String = dotTopic(0).Replace(vbTab, " ")
            Dim nounText As String = dotTopic(1).Replace(vbTab, " ")

            If verbText.TrimEnd.LastIndexOf(" ") > -1 Then
                ' Substring starts at the space itself, leaving a leading space that the Trim in
                ' ShowHelpForTopic removes.
                verbText = verbText.TrimEnd.Substring(verbText.TrimEnd.LastIndexOf(" "))
            End If
            ' A second part that starts with a space means no word continues across the split, so
            ' only the first part's word is used.
            If nounText.StartsWith(" ") Then
                nounText = ""
            Else
                If nounText.IndexOf(" ") > -1 Then
                    nounText = nounText.Substring(0, nounText.IndexOf(" ")).Trim
                End If
            End If
            ' An empty topic falls back to "Interactive Console", which ShowHelpForTopic maps to
            ' the learning center page instead of a cmdlet lookup.
            If verbText & nounText = "" Then
                verbText = "Interactive Console"
            End If
            ShowHelpForTopic(verbText & nounText)
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        End Try
    End Sub

    Friend Sub ShowHelpForTopic(ByVal topic As String)
        If InvokeRequired Then
            Invoke(New _ShowHelpForTopic(AddressOf ShowHelpForTopic), topic)
            Return
        End If
        topic = topic.ToString.Trim
        Try
            Me.Cursor = Cursors.WaitCursor
            ShowHelpWindow()
            ' Any other topic is passed to the help control as a cmdlet name.
            Select Case topic
                Case "Interactive Console"
                    ShowHelpPage(PSPhelpfilePath, helpLearningCenterPage)
                Case Else
                    helpform.WebHelp1.ShowCmdlet(topic)
            End Select
            Me.Cursor = Cursors.Default

        Catch ex As Exception
            Me.Cursor = Cursors.Default
            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        End Try
    End Sub

    Private Sub ShowHelpPage(ByVal helpfile As String, ByVal page As String)
        ShowHelpWindow()
        helpform.WebHelp1.Navigate(helpfile, page)
    End Sub

    Private Sub helpform_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles helpform.FormClosing
        Try
            ' Closing the help form only hides it, unless Shift is held or the application is
            ' exiting. ShowHelpWindow therefore normally reuses the same instance and its state.
            Dim cont As Boolean = If(ModifierKeys = Keys.Shift, True, False)
            If cont = False AndAlso Not _isExiting Then
                e.Cancel = True
                helpform.Hide()
            End If
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        End Try
    End Sub

    Private Sub DotNetBarManager1_AutoHideChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DotNetBarManager1.AutoHideChanged
        ct.UpdateSize(False)
        ct.AdjustBlank()
    End Sub

    Private Sub DotNetBarManager1_BarClosing(ByVal sender As Object, ByVal e As DevComponents.DotNetBar.BarClosingEventArgs) Handles DotNetBarManager1.BarClosing
        Try
            ' Arms consolesizeTimer for 200 ms, so its Tick handler runs after this docking event
            ' returns rather than inside it. BarDock and BarUndock do the same.
            consolesizeTimer.Interval = 200
            consolesizeTimer.Enabled = True
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        End Try
    End Sub

    Private Sub DotNetBarManager1_DockTabClosed(ByVal sender As Object, ByVal e As DevComponents.DotNetBar.DockTabClosingEventArgs) Handles DotNetBarManager1.DockTabClosed
        'Check the view menu states on main form
        Try
            ' Each view menu check mirrors whether its tool window's dock item is still visible.
            ' Every control's Parent must be a PanelDockContainer; a failed cast skips the
            ' remaining lines.
            ButtonItemSnippetsView.Checked = CType(UserControlSnippets.Parent, PanelDockContainer).DockContainerItem.Visible
            ButtonItemSourceControlView.Checked = CType(UserControlFileSCC1.Parent, PanelDockContainer).DockContainerItem.Visible
            ButtonItemFindResultsView.Checked = CType(UserControlFindResults1.Parent, PanelDockContainer).DockContainerItem.Visible
            ButtonItemRemotingView.Checked = CType(UserControlRemote.Parent, PanelDockContainer).DockContainerItem.Visible
            ButtonItemVariablesView.Checked = CType(UserControlVar.Parent, PanelDockContainer).DockContainerItem.Visible
            ButtonItemLibraryView.Checked = CType(QuickClickLibrary.Parent, PanelDockContainer).DockContainerItem.Visible
            ButtonItemHistoryView.Checked = CType(UserControlCommandHistory.Parent, PanelDockContainer).DockContainerItem.Visible
            ButtonItemSystemExplorerView.Checked = CType(SystemExplorer.Parent, PanelDockContainer).DockContainerItem.Visible
            ButtonItemCallStackView.Checked = CType(UserControlCallStack1.Parent, PanelDockContainer).DockContainerItem.Visible
            ButtonItemBreakpointsView.Checked = CType(UserControlBreakpoint1.Parent, PanelDockContainer).DockContainerItem.Visible
            ButtonItemBookmarksView.Checked = CType(UserControlBookmark1.Parent, PanelDockContainer).DockContainerItem.Visible
            ' The console check is updated and persisted to MConsoleState only when the closed tab
            ' is the console's own dock item.
            If e.DockContainerItem Is CType(PanelConsoleM.Parent, PanelDockContainer).DockContainerItem Then
                ButtonItemConsole.Checked = CType(PanelConsoleM.Parent, PanelDockContainer).DockContainerItem.Visible
                'User setting updated here
                SetUserSettingBoolean(settingprops.MConsoleState, ButtonItemConsole.Checked)
            End If

        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        End Try
    End Sub

    Private Sub DotNetBarManager1_BarDock(ByVal sender As Object, ByVal e As System.EventArgs) Handles DotNetBarManager1.BarDock
        'Called when a bar is docked
        consolesizeTimer.Interval = 200
        consolesizeTimer.Enabled = True
    End Sub

    Private Sub DotNetBarManager1_BarTearOff(ByVal sender As Object, ByVal e As System.EventArgs) Handles DotNetBarManager1.BarTearOff
        ct.AdjustBlank()
    End Sub

    Private Sub DotNetBarManager1_BarUndock(ByVal sender As Object, ByVal e As System.EventArgs) Handles DotNetBarManager1.BarUndock
        Dim mybar As DevComponents.DotNetBar.Bar = DirectCast(sender, DevComponents.DotNetBar.Bar)
        ' A bar that ends up floating gets at least 200 x 200 pixels, and RecalcLayout applies the
        ' new size.
        If mybar.DockSide = eDockSide.None Then
            If mybar.Width < 200 Then mybar.Width = 200
            If mybar.Height < 200 Then mybar.Height = 200
            mybar.RecalcLayout()
        End If
        consolesizeTimer.Interval = 200
        consolesizeTimer.Enabled = True
    End Sub

    ''' <summary>
    ''' Bound to the tray context menu's own Click event, so a click on that menu returns the window
    ''' to the full UI.
    ''' </summary>
    Private Sub ShowFullUIToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ContextMenuStripTray.Click
        MiniModeOff()
    End Sub

    Friend Sub ResetVariableToolWindows()
        ' Layout is suspended on both the dock manager and the form while the variables bar is
        ' docked, sized and shown. UserControlVar's grandparent must be a Bar. RecalcLayout runs
        ' after both resumes so it sees the final 75-pixel height.
        DotNetBarManager1.SuspendLayout = True
        Me.SuspendLayout()
        CType(UserControlVar.Parent.Parent, Bar).DockSide = DevComponents.DotNetBar.eDockSide.Top
        DockSite2.GetDocumentUIManager.Dock(CType(UserControlVar.Parent.Parent, Bar))
        CType(UserControlVar.Parent.Parent, Bar).Height = 75
        CType(UserControlVar.Parent.Parent, Bar).Visible = True
        Me.ResumeLayout()
        DotNetBarManager1.SuspendLayout = False
        CType(UserControlVar.Parent.Parent, Bar).RecalcLayout()
    End Sub

    Private Sub SaveDockLayout()
        Try
            ' Writes the current dock arrangement to the _designdata path. A failure is logged and
            ' reported to the user but not rethrown.
            DotNetBarManager1.SaveLayout(_designdata)
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
            meMessageBox(My.Resources.Messages.TxtUnableSave & vbCrLf & _designdata, "", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, False)
        End Try
    End Sub

    Private Sub DeleteDockLayout()
        Try
            ' File.Delete does not throw when the file is absent, so only errors such as denied
            ' access or a locked file reach the log.
            File.Delete(_designdata)
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        End Try

    End Sub

    Sub LoadDockLayout(ByVal _designpath As String)
        If File.Exists(_designpath) Then
            ' layoutloaded is set before loading and reset to False only if LoadLayout throws. The
            ' off-screen check below runs either way.
            layoutloaded = True
            Try
                DotNetBarManager1.LoadLayout(_designpath)
            Catch ex As Exception
                CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
                meMessageBox(My.Resources.Messages.TxtUnableLoadDesign & vbCrLf & _designpath, "", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1, False)
                layoutloaded = False
            End Try

            For Each bar As Bar In DotNetBarManager1.Bars
                'Used to make sure floating palettes show up on the screen
                If bar.BarState = eBarState.Floating AndAlso IsOnScreen(bar.InitalFloatLocation) = False Then
                    bar.ReDock()
                End If
            Next
        End If
    End Sub

    Friend Sub ToggleDisplayMode()
        Me.SuspendLayout()
        ' ControlBox serves as the mode flag: while it is on, the toggle switches to mini mode,
        ' and otherwise back to the full UI.
        If ControlBox Then
            MiniModeOn()
        Else
            MiniModeOff()
        End If
    End Sub

    Friend Sub MiniModeOn()
        ' The dock layout is saved before the overload taking True runs, so the file holds the
        ' arrangement as it stood before mini mode.
        SaveDockLayout()
        MiniModeOn(True)
    End Sub

End Class
