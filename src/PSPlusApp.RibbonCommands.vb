' Ribbon and quick-access handlers for the main window: editor commands, pane layouts, display and
' font choices, PowerShell preference variables, script sharing, and restoring open tabs between
' sessions. Most editor commands first check that the selected dock item's first child is a
' UserControlEditorBase. They then act on the _ActiveEditor and _activeEdit fields, so those
' fields are expected to match the selected tab. Settings are persisted through UserSettingValues
' as they change. SaveLastOpened and InitLastOpened share the CommonTools.lastopened table and the
' _lastopenedfile XML file, writing and reading the same three columns.
Imports System.IO
Imports DevComponents.DotNetBar
Imports PowerShellPlus
Imports PowerShellTabs
Imports System.Threading
Imports System.Text
Imports System.Management.Automation
Imports System.Management.Automation.Runspaces
Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports System.Security.Permissions
Imports System.Security.Principal
Imports System.Net.Mail
Imports System.Web
Imports CommunityServer.WebServices
Imports CommunityServer.WebServices.UserService
Imports System.Management
Imports System.Management.Automation.Host
Imports PowerShellPlus.Debugger
Imports PSP.PermissionCheck
Imports PSP.ST.Components.DebuggerControl
Imports PSP.ST.Components
Imports PSP.ST.Components.ImmediateControl
Imports PSP.ST.Components.OutputControl
Imports PSP.ST.Components.ConsoleBoxControl
Imports PSP.ST.Components.TranscriptControl
Imports ObjectBrowser
Imports ObjectBrowser.UserControlBrowser
Imports ActiproSoftware.SyntaxEditor
Imports Datagram1
Imports Microsoft.Win32
Partial Class PSPlusApp
    Inherits DevComponents.DotNetBar.Office2007RibbonForm

    Private Sub ButtonItemFormat_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonItemFormat.Click
        ' The type test checks the selected tab, but the work is done on the _ActiveEditor and
        ' _activeEdit fields, so those must point at that tab's editor.
        If TypeOf BarMainApp.SelectedDockContainerItem.Control.Controls(0) Is UserControlEditorBase Then
            _ActiveEditor.FormatDocument()
            ' Tab-to-space conversion runs after formatting, so indentation the formatter adds is
            ' converted too.
            If UserSettingValues.GetUserSettingBoolean(UserSettingValues.settingprops.AutoConvertTabs) Then
                _ActiveEditor.TabtoSpace()
            End If

            ' Focus goes back to the text control so typing can continue right after the ribbon
            ' click.
            _activeEdit.Focus()
        End If
    End Sub

    Private Sub ButtonItemTabtoSpace_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonItemTabtoSpace.Click
        ' Same selected-tab guard as Format; without it a console or start page tab would be
        ' handed to the editor fields.
        If TypeOf BarMainApp.SelectedDockContainerItem.Control.Controls(0) Is UserControlEditorBase Then
            _ActiveEditor.TabtoSpace()
            _activeEdit.Focus()
        End If
    End Sub


    Private Sub ButtonItemFeedBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        openWebPage("http://feedback.example/beta_program/")
    End Sub


    Private Sub ButtonItemOptions_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonItemOptions.Click
        ShowPSSettings(0)
    End Sub

    Private Sub ButtonItemUndo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonItemUndo.Click
        UndoCurrentDoc()
    End Sub

    Private Sub ButtonItemRedo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonItemRedo.Click
        RedoCurrentDoc()
    End Sub
    ''' <summary>
    ''' Public so code outside the ribbon can undo too. It needs both an editor tab selected and a
    ''' non-null _activeEdit, and it does nothing when the undo stack is empty.
    ''' </summary>
    Public Sub UndoCurrentDoc()
        If (TypeOf BarMainApp.SelectedDockContainerItem.Control.Controls(0) Is UserControlEditorBase) AndAlso (_activeEdit Is Nothing = False) Then
            With _activeEdit

                If .Document.UndoRedo.CanUndo = True Then
                    .Document.UndoRedo.Undo()
                End If
            End With
        End If
    End Sub
    ''' <summary>
    ''' Mirror of UndoCurrentDoc for redo; CanRedo keeps it a no-op when nothing has been undone.
    ''' </summary>
    Public Sub RedoCurrentDoc()
        If (TypeOf BarMainApp.SelectedDockContainerItem.Control.Controls(0) Is UserControlEditorBase) AndAlso (_activeEdit Is Nothing = False) Then
            With _activeEdit
                If .Document.UndoRedo.CanRedo = True Then
                    .Document.UndoRedo.Redo()
                End If
            End With
        End If
    End Sub

    Private Sub ButtonItemBasicLayout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonItemBasicLayout.Click
        ' Layout is suspended while the panes switch and resumed once at the end, so the form lays
        ' out once instead of after each toggle.
        Me.SuspendLayout()
        ' Basic layout shows only the QuickClick library and the system explorer and hides the
        ' other nine panes.
        ToggleBar(QuickClickLibrary, True)
        ToggleBar(UserControlSnippets, False)
        ToggleBar(UserControlFileSCC1, False)
        ToggleBar(UserControlVar, False)
        ToggleBar(UserControlRemote, False)
        ToggleBar(SystemExplorer, True)
        ToggleBar(UserControlFindResults1, False)
        ToggleBar(UserControlCommandHistory, False)
        ToggleBar(UserControlCallStack1, False)
        ToggleBar(UserControlBreakpoint1, False)
        ToggleBar(UserControlBookmark1, False)
        ' The timer is armed at 200 ms, so its tick comes after ResumeLayout has applied the new
        ' pane sizes.
        consolesizeTimer.Interval = 200
        consolesizeTimer.Enabled = True
        Me.ResumeLayout()
    End Sub

    Private Sub ButtonItemAdvanceLayout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonItemAdvanceLayout.Click
        Me.SuspendLayout()
        ' Advanced layout shows all eleven panes that the basic layout toggles.
        ToggleBar(UserControlSnippets, True)
        ToggleBar(UserControlFileSCC1, True)
        ToggleBar(UserControlVar, True)
        ToggleBar(UserControlRemote, True)
        ToggleBar(UserControlFindResults1, True)
        ToggleBar(UserControlCommandHistory, True)
        ToggleBar(QuickClickLibrary, True)
        ToggleBar(SystemExplorer, True)
        ToggleBar(UserControlCallStack1, True)
        ToggleBar(UserControlBreakpoint1, True)
        ToggleBar(UserControlBookmark1, True)
        consolesizeTimer.Interval = 200
        consolesizeTimer.Enabled = True
        Me.ResumeLayout()
    End Sub

    Private Sub ButtonItemStartPage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonItemStartPage.Click
        Try
            ' The start page visibility flips on each click, and the button's checked state is
            ' copied from the result so the two stay in step.
            DockContainerItemGettingStarted.Visible = Not DockContainerItemGettingStarted.Visible
            ButtonItemStartPage.Checked = DockContainerItemGettingStarted.Visible
            If DockContainerItemGettingStarted.Visible Then
                'activates ActiveTab
                BarMainApp.SelectedDockContainerItem = DockContainerItemGettingStarted
            End If
            ' The new state is saved as the open-help-automatically setting, so the start page
            ' choice carries over to the next session.
            UserSettingValues.SetUserSettingBoolean(UserSettingValues.settingprops.OpenHelpAutomatically, ButtonItemStartPage.Checked)
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        End Try
    End Sub


    Private Sub ButtonItemConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonItemConsole.Click
        ' The button's Checked value is used as it stands here, unlike the mini-mode button below,
        ' which flips its own Checked before acting.
        ToggleBar(PanelConsoleM, ButtonItemConsole.Checked)
        UserSettingValues.SetUserSettingBoolean(UserSettingValues.settingprops.MConsoleState, ButtonItemConsole.Checked)
    End Sub

    Private Sub ButtonItemMinimode_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonItemMinimode.Click
        ' Checked is flipped by hand before ToggleDisplayMode runs.
        ButtonItemMinimode.Checked = Not ButtonItemMinimode.Checked
        ToggleDisplayMode()
    End Sub

    ''' <summary>
    ''' One handler serves all 24 preference buttons; each button's Tag holds "letter;value", and
    ''' the letter picks the preference variable.
    ''' </summary>
    Private Sub PowerShellPreference_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _
            ButtonItemC1.Click, ButtonItemC2.Click, ButtonItemC3.Click, ButtonItemC4.Click, _
            ButtonItemE1.Click, ButtonItemE2.Click, ButtonItemE3.Click, ButtonItemE4.Click, _
            ButtonItemW1.Click, ButtonItemW2.Click, ButtonItemW3.Click, ButtonItemW4.Click, _
            ButtonItemP1.Click, ButtonItemP2.Click, ButtonItemP3.Click, ButtonItemP4.Click, _
            ButtonItemV1.Click, ButtonItemV2.Click, ButtonItemV3.Click, ButtonItemV4.Click, _
            ButtonItemD1.Click, ButtonItemD2.Click, ButtonItemD3.Click, ButtonItemD4.Click
        Dim strCommand As String
        Dim prefParts() As String
        Try
            ' A Tag with no semicolon leaves prefParts with one element, so prefParts(1) throws
            ' and the catch below logs it; no command is sent.
            prefParts = sender.Tag.split(";")
            strCommand = ""
            ' Example: Tag "e;Stop" gives prefParts {"e","Stop"} and the command
            ' $ErrorActionPreference = "Stop". The letter match ignores case.
            Select Case prefParts(0).ToLower()
                Case "w"
                    strCommand = "$WarningPreference = """ & prefParts(1) & """"
                Case "c"
                    strCommand = "$ConfirmPreference = """ & prefParts(1) & """"
                Case "d"
                    strCommand = "$DebugPreference = """ & prefParts(1) & """"
                Case "p"
                    strCommand = "$ProgressPreference = """ & prefParts(1) & """"
                Case "v"
                    strCommand = "$VerbosePreference = """ & prefParts(1) & """"
                Case "e"
                    strCommand = "$ErrorActionPreference = """ & prefParts(1) & """"
                ' An unknown letter leaves without touching the console.
                Case Else
                    Exit Sub
            End Select
            ' Escape is sent first, then the assignment with the true flag, so the command goes
            ' into the console as its own input.
            ct.SendEsc()
            ct.SendTextToConsole(strCommand, True)
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        End Try
    End Sub

    Private Sub ButtonItemConsoleSetting_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonItemConsoleSetting.Click
        ' The button is disabled before the console properties are shown.
        ButtonItemConsoleSetting.Enabled = False
        ShowConsoleProperties()
    End Sub

    Private Sub ButtonItemAddfonts_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonItemAddfonts.Click
        Show_AddMoreFonts()
    End Sub

    Private Sub SliderItemOpacity_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SliderItemOpacity.ValueChanged
        Try
            ' Nothing happens while the form is hidden, so a slider value set during startup
            ' neither changes the opacity nor overwrites the saved setting.
            If Me.Visible Then
                CLog.WriteLog("Opacity = " & CStr(SliderItemOpacity.Value / 100))
                ' The slider works in percent and Opacity takes 0 to 1, so a slider value of 85
                ' gives 0.85; the saved setting keeps the raw 85.
                Me.Opacity = SliderItemOpacity.Value / 100
                UserSettingValues.SetUserSettingNumeric(UserSettingValues.settingprops.MiniModeOpacity, SliderItemOpacity.Value)
            End If
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        End Try
    End Sub

    Private Sub ButtonItemFont_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonItemFont.Click
        Dim fontSize, fontStyleValue As Integer
        Dim result As System.Windows.Forms.DialogResult
        Try
            ' Defaults of size 12 and regular style are used unless the saved settings supply
            ' values; 6 to 30 and 0 to 16 are passed as bounds.
            fontSize = 12
            fontStyleValue = 0
            With FontDialog1
                ' The dialog offers only fixed-pitch fonts unless the variable-width setting is
                ' on.
                .FixedPitchOnly = Not UserSettingValues.GetUserSettingBoolean(UserSettingValues.settingprops.UseVariableWidthFonts)
                UserSettingValues.GetUserSettingNumeric(UserSettingValues.settingprops.EditorFontSize, fontSize, 6, 30)
                UserSettingValues.GetUserSettingNumeric(UserSettingValues.settingprops.EditorFontStyle, fontStyleValue, 0, 16)
                ' The dialog opens on the saved face, size and style, with the stored integer cast
                ' to FontStyle flags.
                .Font = New System.Drawing.Font(UserSettingValues.GetUserSettingString(UserSettingValues.settingprops.EditorFontFace), Convert.ToSingle(fontSize), CType(fontStyleValue, System.Drawing.FontStyle))
                .ShowEffects = False
                result = .ShowDialog(Me)
                If result = System.Windows.Forms.DialogResult.OK Then
                    ' The font is applied only to a live editor, but the choice is saved below in
                    ' any case, so it applies to editors opened later.
                    If _activeEdit IsNot Nothing AndAlso Not _activeEdit.IsDisposed Then
                        _activeEdit.Font = .Font
                        _activeEdit.LineNumberMarginFont = .Font
                    End If
                    UserSettingValues.SetUserSettingString(UserSettingValues.settingprops.EditorFontFace, .Font.FontFamily.Name)
                    ' CInt rounds the size to a whole number using banker's rounding, so 10.5 is
                    ' stored as 10 and 11.5 as 12.
                    UserSettingValues.SetUserSettingNumeric(UserSettingValues.settingprops.EditorFontSize, CInt(.Font.Size))
                    UserSettingValues.SetUserSettingNumeric(UserSettingValues.settingprops.EditorFontStyle, CInt(.Font.Style))
                End If
            End With
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        End Try
    End Sub

    Private Sub ButtonItemShowConsole_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonItemShowConsole.Click
        Try
            ' The console tab is selected only when it is not already selected.
            If BarMainApp.SelectedDockContainerItem IsNot DockContainerItemConsole Then
                BarMainApp.SelectedDockContainerItem = DockContainerItemConsole
            End If
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the code as a new document and then formats it; this relies on OpenFile leaving the
    ''' new document's editor in _ActiveEditor.
    ''' </summary>
    Private Sub InsertScript(ByVal _scriptname As String, ByVal _scriptcode As String)
        OpenFile(_scriptcode, True, _scriptname, False)
        _ActiveEditor.FormatDocument()
    End Sub

    Private Sub ButtonItemDownloadScript_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonItemDownloadScript.Click
        ' The gallery's scripts are fetched into the cache and listed in the Get Scripts window;
        ' those taken there open in editors.
        Dim frmNetworkScripts As New GetNetworkScripts With {.Text = ButtonItemDownloadScript.Text}
        ' The path supplied by the dialog is cut to its file name, so the new tab's title has no
        ' folders in it.
        AddHandler frmNetworkScripts.eInsertScript, Sub(name, entry) InsertScript(Path.GetFileName(name), entry.Content)
        ' The search runs as soon as the dialog is shown, so the list is filled without a click.
        AddHandler frmNetworkScripts.Shown, Sub() frmNetworkScripts.btnSearch.PerformClick()
        ' The dialog's share-folder box is pointed at the folder returned by FetchScripts for the
        ' Community subfolder of the cache.
        frmNetworkScripts.TextBoxXNetworkShareDir.Text = CommunityScripts.MediaGalleryHelper.FetchScripts(Path.Combine(GlobalVars._cachefolder, "Community"))
        frmNetworkScripts.ShowDialog(Me)
    End Sub

    Private Sub ButtonItemSubmitScript_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonItemSubmitScript.Click
        If Not TypeOf BarMainApp.SelectedDockContainerItem.Control.Controls(0) Is UserControlEditorBase Then
            Exit Sub
        End If
        If _activeEdit Is Nothing Then
            Exit Sub
        End If
        ' The check is on the document type as a lowercase string, so ".PS1" also passes, while
        ' modules and other types are refused.
        If _ActiveEditor.GetDocType().ToLower() <> ".ps1" Then
            MsgBox("You can only submit PowerShell scripts.", MsgBoxStyle.Information Or MsgBoxStyle.SystemModal)
            Exit Sub
        End If
        Dim tempFile As String
        Dim wizard As New CommunityScripts.WizardUpload
        ' A random file name in the cache folder, given the ps1 extension, holds the upload copy,
        ' so the user's own file and its unsaved edits are left as they are.
        tempFile = Path.ChangeExtension(Path.Combine(GlobalVars._cachefolder, Path.GetRandomFileName()), "ps1")
        ' The copy is written with the editor's encoding and CRLF line ends, whatever the
        ' document's line ends were.
        _activeEdit.Document.SaveFile(tempFile, _ActiveEditor.Encoding, ActiproSoftware.SyntaxEditor.LineTerminator.CarriageReturnNewline)
        wizard.filepath = tempFile
        wizard.UploadUserName = UserSettingValues.GetUserSettingString(UserSettingValues.settingprops.UploadUserName)
        wizard.UploadKey = UserSettingValues.GetUserSettingString(UserSettingValues.settingprops.UploadKey)
        wizard.ShowDialog(Me)
        ' The temporary copy is removed once the wizard closes, whatever the upload result.
        If File.Exists(tempFile) Then
            File.Delete(tempFile)
        End If
        ' Whatever the user entered in the wizard is saved back, even if the dialog was cancelled,
        ' so the next upload starts with the same values.
        UserSettingValues.SetUserSettingString(UserSettingValues.settingprops.UploadUserName, wizard.UploadUserName)
        UserSettingValues.SetUserSettingString(UserSettingValues.settingprops.UploadKey, wizard.UploadKey)
    End Sub

    Private Sub ButtonItemGetScripts_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonItemGetScripts.Click
        Dim frmNetworkScripts As New GetNetworkScripts
        AddHandler frmNetworkScripts.eInsertScript, AddressOf InsertScriptShare
        If frmNetworkScripts Is Nothing OrElse frmNetworkScripts.IsDisposed Then
            frmNetworkScripts = New GetNetworkScripts
            AddHandler frmNetworkScripts.eInsertScript, AddressOf InsertScriptShare
        End If
        ' The dialog opens on the default network share from the settings.
        frmNetworkScripts.TextBoxXNetworkShareDir.Text = UserSettingValues.GetUserSettingString(UserSettingValues.settingprops.DefaultNetworkShare)
        frmNetworkScripts.bSetHandler = False
        frmNetworkScripts.ShowDialog(Me)
    End Sub

    ''' <summary>
    ''' Handler for picks from the network share dialog; unlike InsertScript, the opened script is
    ''' not reformatted.
    ''' </summary>
    Private Sub InsertScriptShare(ByVal _scriptname As String, ByVal ShareEntry As TreeEntry)
        OpenFile(ShareEntry.Content, True, Path.GetFileName(_scriptname), False)
    End Sub

    Private Sub ButtonItemPublishScript_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonItemPublishScript.Click
        If Not TypeOf BarMainApp.SelectedDockContainerItem.Control.Controls(0) Is UserControlEditorBase Then
            Exit Sub
        End If
        If _activeEdit Is Nothing Then
            Exit Sub
        End If
        Dim tempFile As String
        Dim isQuickClick, fileSaved As Boolean
        Dim defaultExt As String
        Dim extensions() As String
        Dim result As System.Windows.Forms.DialogResult
        Dim fileName, sourceName, targetDir, targetFile As String
        Dim dlgOption As dlgFileOption
        Try
            defaultExt = ".ps1"
            ' Only one extension is used here; the dialog's own filter below is what the user
            ' sees.
            extensions = Split("*.ps1", "|")
            fileSaved = False
            ' QuickClick documents are named and tagged by their library node path, not by the
            ' document file name.
            isQuickClick = GlobalData.CheckQuickClick(_activeEdit)
            tempFile = Path.ChangeExtension(Path.Combine(GlobalVars._cachefolder, Path.GetRandomFileName()), "ps1")
            ' The document is saved to a temporary copy first, so a publish sends the editor's
            ' current text even if it has not been saved.
            _activeEdit.Document.SaveFile(tempFile, _ActiveEditor.Encoding, ActiproSoftware.SyntaxEditor.LineTerminator.CarriageReturnNewline)
            Try
                fileName = _activeEdit.Document.Filename
                sourceName = ""
                If isQuickClick Then
                    fileName = Path.GetFileName(_ActiveEditor.nodeFullPath)
                    sourceName = _ActiveEditor.nodeFullPath
                Else
                    ' The source label passed to the file option dialog is "Editor" for ordinary
                    ' documents and the node path for QuickClick ones.
                    sourceName = "Editor"
                End If
                With SaveFileDialog1
                    .AddExtension = True
                    .CheckPathExists = True
                    .Filter = "All Supported Files|*.ps1;*.psm1|PowerShell Script|*.ps1|PowerShell Module|*.psm1"
                    .DefaultExt = defaultExt
                    .FilterIndex = 1
                    ' The overwrite prompt is off because an existing target is handled by the
                    ' file option dialog below.
                    .OverwritePrompt = False
                    .RestoreDirectory = True
                    .InitialDirectory = UserSettingValues.GetUserSettingString(UserSettingValues.settingprops.DefaultNetworkShare)
                    .ShowHelp = False
                    .Title = "Publish Shared Script"
                    .ValidateNames = True
                    .FileName = fileName
                    result = .ShowDialog(Me)
                End With
                If result = System.Windows.Forms.DialogResult.OK Then
                    Try
                        targetFile = SaveFileDialog1.FileName
                        targetDir = Path.GetDirectoryName(targetFile)
                        ' The target folder's write permission is checked before any copy, so a
                        ' read-only share gets a clear message and not a copy error.
                        If CBool(PermissionChecker.hasWritePermission(targetDir)) Then
                            If File.Exists(targetFile) Then
                                ' An existing target file is left to the option dialog, which gets
                                ' the temporary copy, the target and the source label.
                                dlgOption = New dlgFileOption
                                dlgOption.Setupdialog(tempFile, targetFile, sourceName)
                                dlgOption.ShowDialog()
                            Else
                                Try
                                    ' File.Copy without an overwrite flag is used only when the
                                    ' target does not exist.
                                    File.Copy(tempFile, targetFile)
                                Catch exCopy As Exception
                                    MsgBox("Error :" & exCopy.Message & vbCrLf & exCopy.Source & vbCrLf & exCopy.StackTrace, MsgBoxStyle.Information Or MsgBoxStyle.SystemModal, "Publish Shared Script")
                                End Try
                            End If
                        Else
                            MsgBox("User did not have write access to directory " & targetDir & ". Please check with your system administrator for access right.", MsgBoxStyle.Critical, "Error")
                        End If
                    Catch exCheck As Exception
                        CLog.WriteLog("Error :" & exCheck.Message & vbCrLf & exCheck.Source & vbCrLf & exCheck.StackTrace)
                    End Try
                End If
            Catch exPublish As Exception
                MsgBox("Error :" & exPublish.Message & vbCrLf & exPublish.Source & vbCrLf & exPublish.StackTrace, MsgBoxStyle.Information Or MsgBoxStyle.SystemModal, "Publish Shared Script")
            End Try
            ' The temporary copy is deleted after the inner handler, so it is removed after a
            ' cancel, a denied folder or a publish error; only a failure before this point leaves
            ' it behind.
            If File.Exists(tempFile) Then
                File.Delete(tempFile)
            End If
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        End Try
    End Sub

    Private Sub ButtonItemEmailScript_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonItemEmailScript.Click
        If Not TypeOf BarMainApp.SelectedDockContainerItem.Control.Controls(0) Is UserControlEditorBase Then
            Exit Sub
        End If
        ' The email guard checks only that an editor tab is selected, then reads its text through
        ' _activeEdit.
        Dim scriptText As String = _activeEdit.Document.Text
        ' A blank or whitespace-only server name opens the email settings and sends nothing.
        If GlobalVars.SMTPProvider.ServerName.Trim().Length = 0 Then
            MsgBox("Email server not set", MsgBoxStyle.OkOnly)
            ShowEmailSetting()
            Exit Sub
        End If
        Dim mailBody As String = scriptText
        ' Both sides are lowercased, so the signature marker is found whatever its case. A marker
        ' at index 0 is not cut, because only positions above zero count.
        Dim sigPos As Integer = mailBody.ToLower().IndexOf("# SIG # Begin signature block".ToLower())
        If sigPos > 0 Then
            ' The kept text ends just before the marker. With the marker at index 40,
            ' characters 0 to 39 are sent.
            mailBody = mailBody.Substring(0, sigPos)
        End If
        ' A failed send also opens the email settings so the server details can be corrected.
        If Not GlobalVars.SMTPProvider.SendScript(mailBody) Then
            ShowEmailSetting()
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Thin wrapper that passes the message straight to the shared SMTP provider and returns its
    ''' success flag.
    ''' </summary>
    Public Function SendEmail(ByVal recepient As String, ByVal subject As String, ByVal body As String) As Boolean
        Return GlobalVars.SMTPProvider.SendMessage(recepient, subject, body)
    End Function

    Public Sub renameCurrentEntry(ByVal name As String)
        ' Sets the title of the entry held in GlobalVars._CurrentEntry.
        GlobalVars._CurrentEntry.Text = name
    End Sub

    Private Sub RibbonControlPSP_AfterQatDialogChangesApplied(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RibbonControlPSP.AfterQatDialogChangesApplied
        ' Quick-access items 1 to Count-3 get numeric key tips. With 8 items, items 1 to 5 get "1"
        ' to "5", and item 0 and the last two keep their own.
        For i As Integer = 1 To RibbonControlPSP.QuickToolbarItems.Count - 3
            RibbonControlPSP.QuickToolbarItems(i).KeyTips = i.ToString()
        Next
    End Sub

    Public Sub InitLastOpened()
        Dim rows As DataRowCollection
        Dim filePath, nodeFullPath As String
        Dim nodeIndex As Integer
        Dim row As DataRow
        Dim i As Integer
        Try
            rows = Nothing
            ' The table has the same three columns SaveLastOpened writes, so each saved row can be
            ' read back by name.
            CommonTools.lastopened = CommonTools.CreateUniversalDatabase("lastopened", New String() {"path", "nodeIndex", "nodeFullPath"})
            ' With no saved file, rows stays Nothing and nothing is reopened.
            If File.Exists(_lastopenedfile) Then
                CommonTools.lastopened.ReadXml(_lastopenedfile)
                rows = CommonTools.lastopened.Tables("lastopened").Rows
            End If
            If rows IsNot Nothing Then
                For i = 1 To rows.Count
                    row = rows(i - 1)
                    filePath = CStr(row("path"))
                    nodeIndex = CInt(row("nodeIndex"))
                    nodeFullPath = CStr(row("nodeFullPath"))
                    ' Rows with a node path reopen through the QuickClick library at their node
                    ' index; rows without one reopen as plain files.
                    If nodeFullPath <> "" Then
                        Me.QuickClickLibrary.openEmbedScript(nodeIndex, filePath, nodeFullPath)
                    Else
                        OpenFile(filePath)
                    End If
                Next
            End If
        Catch ex As Exception
            ' A failure on any row is logged and stops the remaining rows from opening.
            CLog.WriteLog("Error: " & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        Finally
            ' The shared table is cleared in all cases, so it exists only while tabs are being
            ' restored.
            CommonTools.lastopened = Nothing
        End Try
    End Sub

    Public Sub SaveLastOpened()
        Dim editor As UserControlEditorBase
        Dim row As DataRow
        Dim fileName As String
        Dim item As DevComponents.DotNetBar.DockContainerItem
        Dim nodeFullPath As String
        Dim nodeIndex As Integer
        Dim itemPanel As System.Windows.Forms.Panel
        Dim savedPath, qcPath As String
        Try
            ' The old file is deleted first, so the new file holds only the tabs open now, and
            ' none are left over from before.
            If File.Exists(_lastopenedfile) Then
                File.Delete(_lastopenedfile)
            End If
            CommonTools.lastopened = CommonTools.CreateUniversalDatabase("lastopened", New String() {"path", "nodeIndex", "nodeFullPath"})
            fileName = ""
            savedPath = ""
            qcPath = ""
            nodeIndex = 0
            nodeFullPath = ""
            ' Every dock item in the main bar is checked; only those whose panel's first child is
            ' an editor are recorded.
            For Each item In BarMainApp.Items
                itemPanel = CType(item.Control, System.Windows.Forms.Panel)
                If itemPanel.Controls.Count > 0 Then
                    editor = TryCast(itemPanel.Controls(0), UserControlEditorBase)
                Else
                    editor = Nothing
                End If
                If editor IsNot Nothing Then
                    fileName = editor.SyntaxEditorMain.Document.Filename
                    qcPath = editor.QCPath
                    nodeIndex = editor.nodeIndex
                    nodeFullPath = editor.nodeFullPath
                    ' Editors with an empty file name are skipped and are not reopened next
                    ' session.
                    If fileName <> "" Then
                        row = CommonTools.lastopened.Tables("lastopened").NewRow()
                        ' Not and And do not short-circuit here, but both sides are plain string
                        ' tests. A QuickClick path wins unless the file name starts with "~{".
                        If Not (qcPath = "") And Not fileName.StartsWith("~{") Then
                            savedPath = qcPath
                        ElseIf fileName.ToLower().StartsWith(CommonTools.public_appfolder.ToLower()) Then
                            savedPath = Path.GetFileName(fileName)
                        Else
                            savedPath = fileName
                        End If
                        row("path") = savedPath
                        row("nodeIndex") = nodeIndex
                        row("nodeFullPath") = nodeFullPath
                        CommonTools.lastopened.Tables("lastopened").Rows.Add(row)
                    End If
                End If
            Next
            ' The table is written only after the loop; an error before this point leaves no file
            ' at all, since the old one was already deleted.
            CommonTools.lastopened.WriteXml(_lastopenedfile)
        Catch ex As Exception
            CLog.WriteLog("Error: " & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        End Try
    End Sub
End Class
