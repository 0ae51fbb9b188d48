' Window-level behaviour for the main application form: modal setup wizards, Win32 message
' filtering, move, resize and mouse-wheel handling, theme switching, the shutdown sequence, and
' sending library entries to an editor tab or to the console. Most handlers pass the event on to
' the form's `ct` member, then update form fields such as `_normalsize`, `_formwidth` or the
' `_bag*` values. Those `_bag*` fields let ShowMini and ShowNormal restore each other's changes.
' Shutdown runs as one ordered chain inside FormClosing: documents first, then settings, host
' session, source control, tabs and databases, then global handlers. The exit flag `_isExiting`
' stays set only if the chain passes the save step.
Imports System.Threading
Imports PSP.MainApp.Form
Imports PSP.PermissionCheck

Partial Class PSPlusApp
    Inherits DevComponents.DotNetBar.Office2007RibbonForm

    ''' <summary>
    ''' Created on demand in UpdateHelpWindow whenever it is Nothing or disposed, and hidden and
    ''' closed during FormClosing if still alive.
    ''' </summary>
    Public WithEvents helpform As LearningCenter
    ''' <summary>
    ''' Used during shutdown, where SaveNews is called on it after the recents are saved.
    ''' </summary>
    Public WithEvents UserControlStartPage1 As UserControlStartPage

    ''' <summary>
    ''' The wizard reads the SQL explorer XML from the Internal folder under the system explorer
    ''' folder, and it loads remote settings before it is shown. Its updateRemoteSetting event is
    ''' routed to this form only while the dialog is open. The explorer control is enabled on both
    ''' OK and cancel, but it is rebuilt through setupsqlrs only on OK. If anything throws, the
    ''' error is logged and the explorer is not enabled.
    ''' </summary>
    Private Sub LoadWelcomeWizard()
        Try
            Dim Welcomeform As New WizardForm
            AddHandler Welcomeform.updateRemoteSetting, AddressOf updateRemoteSetting
            Welcomeform.UserControlSQLExplorerSetup1.xmlfilename = IO.Path.Combine(CStr(cGetFolder.GetAppFolder(PermissionChecker.FolderType.SystemExplorer)), "Internal\SQLExplorer.XML")
            Welcomeform.UserControlSQLExplorerSetup1.loadXML()
            Welcomeform.UserControlRemote1.LoadRemoteSetting()
            Welcomeform.TopLevel = True
            ' ShowDialog blocks until the wizard closes, so the handler removal and Dispose below
            ' run only after the user has finished with it.
            Dim result As System.Windows.Forms.DialogResult = Welcomeform.ShowDialog()
            RemoveHandler Welcomeform.updateRemoteSetting, AddressOf updateRemoteSetting
            Welcomeform.Dispose()
            If result = System.Windows.Forms.DialogResult.OK Then
                Me.SystemExplorer.UserControlSQLExplorer1.setupsqlrs()
            End If
            Me.SystemExplorer.UserControlSQLExplorer1.Enabled = True
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & Chr(13) & Chr(10) & ex.Source & Chr(13) & Chr(10) & ex.StackTrace)
        End Try
    End Sub

    Private Sub LoadPublishToModuleWizard()
        Try
            Dim PublishToModuleWizard As New PublishToModuleWizard
            PublishToModuleWizard.TopLevel = True
            ' Shown modally with this form as owner; the dialog result is not used.
            Dim result As System.Windows.Forms.DialogResult = PublishToModuleWizard.ShowDialog(Me)
            PublishToModuleWizard.Dispose()
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & Chr(13) & Chr(10) & ex.Source & Chr(13) & Chr(10) & ex.StackTrace)
        End Try
    End Sub


    ''' <summary>
    ''' Can be called from any thread. Off the UI thread it re-enters itself through Invoke, which
    ''' waits until the UI thread has run it. The help form is therefore created and updated only on
    ''' the thread that owns this form.
    ''' </summary>
    Friend Sub UpdateHelpWindow()
        If Me.InvokeRequired Then
            Dim d As New _UpdateHelpWindow(AddressOf UpdateHelpWindow)
            Me.Invoke(d)
        Else
            If helpform Is Nothing OrElse helpform.IsDisposed Then helpform = New LearningCenter(Me)
            helpform.WebHelp1.UpdateTree()
        End If
    End Sub
    <DebuggerStepThrough()> _
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        ' Messages sent to this form's own handle with code 532 are replaced by whatever
        ' ct.ProcessSizeMsg returns before the base class handles them. Messages for child handles
        ' pass through unchanged.
        If m.Msg = 532 And m.HWnd.Equals(Me.Handle) Then
            m = ct.ProcessSizeMsg(m)
        ElseIf m.Msg = 274 And m.HWnd.Equals(Me.Handle) Then

            If m.LParam = &HF030 Then
            End If
        End If

        ' With `_nodeactivate` set, a deactivation (WParam 0) is rewritten to -1 so the base class
        ' handles it as an activation. Without the flag, the console is told through
        ' CheckForSelection(True) and KillFocus before the message goes on. The `ct` guard matters
        ' because this can run before the console exists or after it is disposed.
        If m.Msg = WM_NCACTIVATE And _nodeactivate And m.WParam = 0 Then
            m.WParam = New IntPtr(-1)
        ElseIf m.Msg = WM_NCACTIVATE And m.WParam = 0 Then

            If ct IsNot Nothing AndAlso Not ct.IsDisposed Then
                ct.CheckForSelection(True)
                ct.KillFocus()
            End If
        End If
        MyBase.WndProc(m)

    End Sub
    ''' <summary>
    ''' Called on every window move, not once per drag.
    ''' </summary>
    Private Sub PSPlusApp_Move(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Move
        ct.CancelContext()
    End Sub
    ''' <summary>
    ''' While the form is maximized with a control box, the restore bounds are kept in
    ''' `_normalsize`. They are only overwritten when their width differs from the current width, so
    ''' a maximized-size rectangle is never stored as the normal size.
    ''' </summary>
    Private Sub PSPlusApp_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        If Me.WindowState = FormWindowState.Maximized And Me.ControlBox Then

            If Not Me.RestoreBounds.Width = Me.Width Then
                _normalsize = Me.RestoreBounds
            End If

        End If

    End Sub

    Private Sub PanelConsoleM_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles PanelConsoleM.Resize
        ' The console follows the size of its panel (once it has been made).
        If ct IsNot Nothing Then UpdateSize()
    End Sub

    Private Sub PSPlusApp_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseWheel
        ' Ctrl+wheel makes the console font one point larger or smaller per notch, within 8 to 36.
        If Control.ModifierKeys <> Keys.Control Then Return
        ' Math.Sign turns any wheel delta into +1 or -1, so a single event changes the size by
        ' exactly one point. From 36, a step up gives 37, which fails the range test, so the size
        ' stays 36.
        Dim fontSize As Integer = ct.GetFontSize + Math.Sign(e.Delta)
        If fontSize >= 8 AndAlso fontSize <= 36 Then SetFontSize(fontSize)
    End Sub

    ''' <summary>
    ''' Errors in each stage are logged and swallowed, so closing goes ahead after a failure. The
    ''' one exception is a failed document save, which cancels the close.
    ''' </summary>
    Private Sub PSPlusApp_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            _isExiting = True

            CLog.WriteLog("PSPlusApp_FormClosing")
            '1. Save All Documents
            CLog.WriteLog("Save All")
            ' A False result cancels the close and undoes the exit flag and the restart request.
            ' The form is shown again so the user can deal with the unsaved documents.
            If Not SaveAllDocuments(False) Then
                e.Cancel = True
                updaterestart = False
                _isExiting = False
                Me.Show()
                Return
            End If
            TimerAutoSave.Enabled = False

            ' Both casts assume the console panel sits in a PanelDockContainer whose container
            ' control is a Bar. If either one yields Nothing, the next access throws into the
            ' outer Catch, and every later shutdown step is skipped.
            Dim dockcontainer As DevComponents.DotNetBar.PanelDockContainer = TryCast(PanelConsoleM.Parent, DevComponents.DotNetBar.PanelDockContainer)
            Dim bar As DevComponents.DotNetBar.Bar = TryCast(dockcontainer.DockContainerItem.ContainerControl, DevComponents.DotNetBar.Bar)

            If bar.BarState = DevComponents.DotNetBar.eBarState.AutoHide Then
                bar.AutoHide = False
            End If


            CLog.WriteLog("StopExecution")
            ' All three execution flags are put into the stop state, and then the UI thread waits
            ' one second before moving on to saving settings.
            bExecuteStop = True
            bExecuteWait = False
            bExecuteSilentWait = False
            System.Threading.Thread.Sleep(1000)

            'save email settings
            CLog.WriteLog("Save Setting")
            ' The ten SMTP values are joined in a fixed order, each followed by the `|ESSetting|`
            ' marker, so the string ends with a marker too. The fields are positional and carry no
            ' names. The whole string is passed through ClassEncrypt.Encrypt before it is stored
            ' as the email setting.
            Dim dataconfig As String = ""
            dataconfig = dataconfig & SMTPProvider.SenderName.ToString & "|ESSetting|"
            dataconfig = dataconfig & SMTPProvider.SenderEmailAddress.ToString & "|ESSetting|"
            dataconfig = dataconfig & SMTPProvider.ServerName.ToString & "|ESSetting|"
            dataconfig = dataconfig & SMTPProvider.Timeout.ToString & "|ESSetting|"
            dataconfig = dataconfig & SMTPProvider.UserName.ToString & "|ESSetting|"
            dataconfig = dataconfig & SMTPProvider.Password.ToString & "|ESSetting|"
            dataconfig = dataconfig & SMTPProvider.Port.ToString & "|ESSetting|"
            dataconfig = dataconfig & SMTPProvider.RequiresAuthentication.ToString & "|ESSetting|"
            dataconfig = dataconfig & SMTPProvider.ProviderName.ToString & "|ESSetting|"
            dataconfig = dataconfig & SMTPProvider.useSSL.ToString & "|ESSetting|"
            UserSettingValues.SetUserSettingString(UserSettingValues.settingprops.EmailSetting, ClassEncrypt.Encrypt(dataconfig))
            UserSettingValues.SetUserSettingString(UserSettingValues.settingprops.MainQATSetting, RibbonControlPSP.QatLayout)

            CLog.WriteLog("Save Recents")
            SaveRecents()
            CLog.WriteLog("Save News")
            UserControlStartPage1.SaveNews()
            Try
                ' Only when a remote runspace is pushed: the console gets focus, an Esc and a line
                ' break, and pending messages are pumped. Exit-PSSession is then typed into the
                ' host. This has its own Try so a failure here does not skip the saves that
                ' follow.
                If PlusHost1.PSPlusHost.IsRunspacePushed Then
                    CLog.WriteLog("PlusHost Exit Remoteing")
                    PlusHost1.ReleaseHost()
                    ct.p1.Focus()
                    ct.SendEsc()
                    System.Console.Write(Chr(13) & Chr(10))
                    System.Windows.Forms.Application.DoEvents()
                    PlusHost1.SendText("Exit-PSSession" & Chr(13) & Chr(10))
                End If
            Catch ex As Exception
                CLog.WriteLog("Error :" & ex.Message & Chr(13) & Chr(10) & ex.Source & Chr(13) & Chr(10) & ex.StackTrace)

            End Try

            Try
                CLog.WriteLog("Save Databases")
                UserControlRemote.SaveRemoteSetting(True)
                PSP.Components.CodeExpansion.Database.SaveRemoteDatabase(_remotedatabasepath)

                CLog.WriteLog("Releasing Host")
                PlusHost1.ReleaseHost()
                ' A DebugState above 1 ends the debug session. Any other state sends Ctrl+C to the
                ' host instead.
                If PlusHost1.DebugState > 1 Then
                    CLog.WriteLog("Exit Debug Session")
                    PlusHost1.ExitSession()
                Else
                    CLog.WriteLog("CTRL+C")
                    PlusHost1.CtrlC()
                End If


                CLog.WriteLog("Save LastOpened")
                SaveLastOpened()

                '4. save settings
                If Me.ControlBox And RibbonControlPSP.Visible Then
                    CLog.WriteLog("Saving User Settings")
                    SaveUserSettings("default")
                    Dim saveDock As Boolean = UserSettingValues.GetUserSettingBoolean(UserSettingValues.settingprops.SaveDock)
                    If saveDock Then
                        SaveDockLayout()
                    End If
                End If


                Me.Hide()

                CLog.WriteLog("CLose Source control")
                ' Source control is closed in steps, each guarded by its own flag: the project is
                ' closed if it was opened, the provider is uninitialized if it was initialized,
                ' and the library is freed if it was loaded.
                If UserControlFileSCC1.msscci.openpass Then
                    UserControlFileSCC1.msscci.CloseProject()
                End If
                If UserControlFileSCC1.msscci.initpass Then
                    UserControlFileSCC1.msscci.Uninitialize()
                End If
                If (_mainapp.UserControlFileSCC1.msscci.loadpass) Then
                    _mainapp.UserControlFileSCC1.msscci.FreeLibrary()
                End If
                CLog.WriteLog("Close All Tab")
                ' The document tabs are copied into a separate collection first, because
                ' CloseDockTab changes BarMainApp.Items and closing tabs while enumerating that
                ' collection would fail. The console tab and the new-tab item are never closed.
                ' Hidden tabs are skipped.
                Dim groupDocuments As New Collections.ObjectModel.Collection(Of DevComponents.DotNetBar.DockContainerItem)
                For Each item As DevComponents.DotNetBar.DockContainerItem In Me.BarMainApp.Items
                    If Not (item.Name = "DockContainerItemConsole" Or item.Name = "DockContainerItemNewTab") Then groupDocuments.Add(item)
                Next item
                For x As Integer = 0 To groupDocuments.Count - 1
                    If Not (groupDocuments(x).Name = "DockContainerItemConsole" Or groupDocuments(x).Name = "DockContainerItemNewTab") Then
                        If groupDocuments(x).Visible Then Me.BarMainApp.CloseDockTab(groupDocuments(x))
                    End If
                Next
                ' Written once the closing tabs have put their documents' settings in it.
                PSP.Components.CodeExpansion.Database.SaveEditorDatabase(_editordatabasepath)

                CLog.WriteLog("Save Solution")
                QuickClickLibrary.SaveSolution()
                SystemExplorer.SaveSolution()

                ' The console's timer is stopped before EndHook. EndHook has its own Try so that a
                ' failure there does not prevent the keywords, help form and databases from being
                ' saved.
                ct.Timer1.Enabled = False
                Try
                    ct.EndHook()
                Catch ex As Exception
                    CLog.WriteLog("Error :" & ex.Message & Chr(13) & Chr(10) & ex.Source & Chr(13) & Chr(10) & ex.StackTrace)

                End Try
                CLog.WriteLog("Saving Keywords")
                SaveAuthorizedKeywords()
                If helpform IsNot Nothing AndAlso Not helpform.IsDisposed Then
                    helpform.Hide()
                    helpform.Close()
                End If
                CLog.WriteLog("Cancel Background Thread")

                ' The IntelliSense worker is only asked to cancel; closing does not wait for it to
                ' finish.
                If BackgroundWorkerInitISense.WorkerSupportsCancellation AndAlso BackgroundWorkerInitISense.IsBusy Then
                    BackgroundWorkerInitISense.CancelAsync()
                End If
                CLog.WriteLog("Close Help RunSpace")
                ' ObjectClose runs before the main, .NET and WMI databases are saved. The .NET
                ' save is the only one called with True.
                PSP.Components.CodeExpansion.Database.ObjectClose()
                CLog.WriteLog("Saving Data")
                PSP.Components.CodeExpansion.Database.SaveMainDatabase(False)
                PSP.Components.CodeExpansion.Database.SaveNETDatabase(True)
                PSP.Components.CodeExpansion.Database.SaveWMIDatabase(False)
                CLog.WriteLog("Done saving data")

            Catch ex As Exception
                CLog.WriteLog("Error :" & ex.Message & Chr(13) & Chr(10) & ex.Source & Chr(13) & Chr(10) & ex.StackTrace)

            End Try
            'clean temp
            Try
                CLog.WriteLog("Cleaning temp scripts")
                ' Temp scripts are cleaned in a separate Try, so this runs even when the big save
                ' block above fails partway through.
                GlobalData.CleanTempScripts()
            Catch ex As Exception
                CLog.WriteLog("Error :" & ex.Message & Chr(13) & Chr(10) & ex.Source & Chr(13) & Chr(10) & ex.StackTrace)
            End Try

            ' The application-wide modal, thread-exception and unhandled-exception handlers are
            ' detached last, after `_mainapp` is cleared.
            _mainapp = Nothing
            Try
                RemoveHandler System.Windows.Forms.Application.EnterThreadModal, AddressOf EnterThreadModalHandler
                RemoveHandler System.Windows.Forms.Application.ThreadException, AddressOf ThreadExceptionHandler
                RemoveHandler System.AppDomain.CurrentDomain.UnhandledException, AddressOf UnhandledExceptionHandler
            Catch ex As Exception
                CLog.WriteLog("Error :" & ex.Message & Chr(13) & Chr(10) & ex.Source & Chr(13) & Chr(10) & ex.StackTrace)
            End Try

        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & Chr(13) & Chr(10) & ex.Source & Chr(13) & Chr(10) & ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' After a resize drag, the console ends its drag mode, the new client size is recorded in
    ''' `_formwidth` and `_formheight`, and AdjustColor runs.
    ''' </summary>
    Private Sub PSPlusApp_ResizeEnd(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.ResizeEnd
        ct.EndDrag()
        _formwidth = Me.ClientRectangle.Width
        _formheight = Me.ClientRectangle.Height
        AdjustColor()
    End Sub
    ''' <summary>
    ''' Before a resize drag starts, the console is told to check its selection with False and to
    ''' enter drag mode. ResizeEnd undoes the drag mode.
    ''' </summary>
    Private Sub PSPlusApp_ResizeBegin(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.ResizeBegin
        ct.CheckForSelection(False)
        ct.StartDrag()
    End Sub

#Region "Form Theme"

    ''' <summary>
    ''' A string parameter is parsed by name into an eStyle. An unknown name makes Enum.Parse throw
    ''' here. Styles whose numeric value is above 3 use one start-button image and the rest use the
    ''' other. A Color parameter only changes the tint and leaves the style alone.
    ''' </summary>
    Private Sub AppCommandTheme_Executed(ByVal sender As Object, ByVal e As EventArgs) Handles AppCommandTheme.Executed
        Dim Source As DevComponents.DotNetBar.ICommandSource = DirectCast(sender, DevComponents.DotNetBar.ICommandSource)
        If TypeOf Source.CommandParameter Is [String] Then
            Dim selectedStyle As DevComponents.DotNetBar.eStyle = CType([Enum].Parse(GetType(DevComponents.DotNetBar.eStyle), (Source.CommandParameter.ToString())), DevComponents.DotNetBar.eStyle)
            If selectedStyle > 3 Then
                Office2007StartButton1.Image = My.Resources.Resources.Text_Document_24

            Else
                Office2007StartButton1.Image = My.Resources.Resources.editorImg38

            End If


            DevComponents.DotNetBar.StyleManager.ChangeStyle(selectedStyle, Color.Empty)
        ElseIf TypeOf Source.CommandParameter Is Color Then
            DevComponents.DotNetBar.StyleManager.ColorTint = CType(Source.CommandParameter, Color)

        End If
        Invalidate()
    End Sub

#End Region

#Region "Select theme color"

    ''' <summary>
    ''' Opening the picker records the current style and clears the selection flag. If the picker
    ''' closes with no colour chosen, the recorded style is reapplied with Color.Empty, which undoes
    ''' any tint left over from previews.
    ''' </summary>
    Private Sub buttonStyleCustom_ExpandChange(ByVal sender As Object, ByVal e As EventArgs) Handles buttonStyleCustom.ExpandChange
        If buttonStyleCustom.Expanded Then
            m_ColorSelected = False
            m_ManagerStyle = DevComponents.DotNetBar.StyleManager.Style
        Else
            If Not m_ColorSelected Then
                DevComponents.DotNetBar.StyleManager.ChangeStyle(m_ManagerStyle, Color.Empty)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Hovering over a colour applies it as a live tint. The ExpandChange handler reverts it if
    ''' nothing is chosen.
    ''' </summary>
    Private Sub buttonStyleCustom_ColorPreview(ByVal sender As Object, ByVal e As DevComponents.DotNetBar.ColorPreviewEventArgs) Handles buttonStyleCustom.ColorPreview
        DevComponents.DotNetBar.StyleManager.ColorTint = e.Color
    End Sub

    ''' <summary>
    ''' The chosen colour becomes the button's command parameter, so when the theme command runs
    ''' from this button it takes the Color branch of AppCommandTheme_Executed.
    ''' </summary>
    Private Sub buttonStyleCustom_SelectedColorChanged(ByVal sender As Object, ByVal e As EventArgs) Handles buttonStyleCustom.SelectedColorChanged
        m_ColorSelected = True
        buttonStyleCustom.CommandParameter = buttonStyleCustom.SelectedColor
    End Sub

#End Region


    ''' <summary>
    ''' The "runas" verb only works through the shell, which is why UseShellExecute is True. If the
    ''' process cannot start, for example when the user declines the elevation prompt, the exception
    ''' is swallowed and nothing is reported.
    ''' </summary>
    Friend Sub RunElevated(ByVal path As String, ByVal args As String)
        Dim processStartInfo As New ProcessStartInfo()
        Dim processToRun As New Process()

        processStartInfo.UseShellExecute = True
        processStartInfo.FileName = path
        processStartInfo.Arguments = args
        processStartInfo.Verb = "runas"

        processToRun.StartInfo = processStartInfo
        Try
            processToRun.Start()
        Catch e As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Checks whether the current Windows identity's token is in the built-in Administrators role.
    ''' Under UAC, a process that is not elevated gets False even for an administrator account.
    ''' </summary>
    Public Function _isAdmin() As Boolean

        Dim identity As System.Security.Principal.WindowsIdentity = System.Security.Principal.WindowsIdentity.GetCurrent
        Dim p As System.Security.Principal.WindowsPrincipal = New System.Security.Principal.WindowsPrincipal(identity)

        _isAdmin = p.IsInRole(System.Security.Principal.WindowsBuiltInRole.Administrator)
        p = Nothing
        identity = Nothing
    End Function

    ''' <summary>
    ''' Editor modes open the entry as a tab. Console modes type the entry into the host. Any
    ''' exception is logged and not passed on.
    ''' </summary>
    Public Sub ExecuteStatement(ByVal code As String, ByVal silent As Boolean, ByVal type As TreeEntry.EntryType, ByVal mode As TreeViewSelector.InsertMode, ByVal language As String, ByVal nodeIndex As Integer, ByVal QCPath As String, ByVal nodeFullPath As String)
        Try


            Select Case mode
                Case TreeViewSelector.InsertMode.EditorInsert
                    'open quickclick org with the entry
                    For Each item As DevComponents.DotNetBar.BaseItem In BarMainApp.Items
                        ' If a tab already holds an editor for the same QCPath and nodeFullPath,
                        ' that editor's file is opened again and the method returns, so an entry
                        ' never gets a second tab.
                        If (TryCast(item, DevComponents.DotNetBar.DockContainerItem).Control.Controls.Count > 0) AndAlso (TypeOf (TryCast(item, DevComponents.DotNetBar.DockContainerItem).Control.Controls(0)) Is UserControlEditorBase) Then
                            If TryCast(TryCast(item, DevComponents.DotNetBar.DockContainerItem).Control.Controls(0), UserControlEditorBase).QCPath = QCPath Then
                                If TryCast(TryCast(item, DevComponents.DotNetBar.DockContainerItem).Control.Controls(0), UserControlEditorBase).nodeFullPath = nodeFullPath Then

                                    OpenFile(TryCast(TryCast(item, DevComponents.DotNetBar.DockContainerItem).Control.Controls(0), UserControlEditorBase).SyntaxEditorMain.Document.Filename)
                                    Exit Sub
                                End If
                            End If

                        End If

                    Next
                    ' A new document is created from the pattern "*" plus the language extension,
                    ' with ".ps1" when the language is empty. It is named after the last segment
                    ' of nodeFullPath; for example, "Tools\Get.ps1" gives "Get.ps1".
                    If (language = "") Then language = ".ps1"
                    OpenFile("*" & language, False, IO.Path.GetFileName(nodeFullPath), False)
                    Me.TopMost = True
                    'note : the handle (hwnd) shall be initialized first before invoke. Otherwise it'll give Invoke or BeginInvoke exception
                    Me.Show()
                    Me.TopMost = False
                    ' An existing breakpoint file for the `~` + QCPath + nodeFullPath key is
                    ' reused if there is one, so breakpoints stay on the same file. Otherwise a
                    ' new temp script name is made.
                    Dim tempfile As String = UserControlBreakpoint1.GetQuickClickFileIfBreakpointPresent("~" & QCPath + nodeFullPath)
                    If tempfile Is Nothing Then tempfile = GlobalData.GetTempScriptName(nodeFullPath, ".ps1")
                    ' The editor text is replaced with the entry's code, saved to the temp file
                    ' with Windows line ends, and tagged with the same `~` key. It is then marked
                    ' unmodified so the new tab does not count as having unsaved changes.
                    _ActiveEditor.SyntaxEditorMain.Document.Text = ""
                    _ActiveEditor.SyntaxEditorMain.Document.InsertText(ActiproSoftware.SyntaxEditor.DocumentModificationType.Overwrite, 0, code)
                    _ActiveEditor.SyntaxEditorMain.Document.Filename = tempfile
                    _ActiveEditor.SyntaxEditorMain.Document.Tag = "~" & QCPath + nodeFullPath
                    _ActiveEditor.SyntaxEditorMain.Document.SaveFile(tempfile, ActiproSoftware.SyntaxEditor.LineTerminator.Windows)
                    _ActiveEditor.SyntaxEditorMain.Caret.Offset = 0

                    _ActiveEditor.nodeIndex = nodeIndex
                    _ActiveEditor.QCPath = QCPath
                    _ActiveEditor.nodeFullPath = nodeFullPath
                    _ActiveEditor.SyntaxEditorMain.Document.Modified = False
                    If (TypeOf (_ActiveEditor) Is PSEditorControl) Then
                        CType(_ActiveEditor, PSEditorControl).LoadDocumentSetting()
                    End If

                    ' The recent entry joins four fields with `\.EMS.\`. Index 3, QCPath "A" and
                    ' node "B\c" give "EmbedScript\.EMS.\3\.EMS.\A\.EMS.\B\c".
                    Me.AddToRecent("EmbedScript\.EMS.\" & nodeIndex & "\.EMS.\" & QCPath & "\.EMS.\" & nodeFullPath)
                Case TreeViewSelector.InsertMode.ConsoleExecute, TreeViewSelector.InsertMode.ConsoleInsert
                    ' Only ConsoleExecute adds a missing CRLF, so the line is submitted.
                    ' ConsoleInsert leaves the code as it is at the prompt. For example, "dir"
                    ' becomes "dir" plus CRLF for execute and stays "dir" for insert.
                    If Not code.EndsWith(Chr(13) & Chr(10)) AndAlso mode = TreeViewSelector.InsertMode.ConsoleExecute Then
                        code = code & Chr(13) & Chr(10)
                    End If
                    PlusHost1.ReleaseHost()
                    ' A console hidden behind an editor can't take the focus: the console tab comes
                    ' to the front, so what the user types next (an answer to Read-Host) goes to
                    ' the console and not to the library, whose Enter would run the entry again.
                    If Not ct.p1.Visible Then BarMainApp.SelectedDockContainerItem = DockContainerItemConsole
                    ct.p1.Focus()
                    ct.SendEsc()
                    ' For embedded scripts, one-liners and scripts, a line break goes to the
                    ' console first, so the entry starts on a fresh line.
                    If type = TreeEntry.EntryType.EmbeddedScript Or _
                          type = TreeEntry.EntryType.OneLiner Or _
                          type = TreeEntry.EntryType.Script Then
                        System.Console.Write(Chr(13) & Chr(10))
                    End If

                    System.Windows.Forms.Application.DoEvents()
                    ' Silent mode runs the code through ExecuteAndReturn without typing it.
                    ' Otherwise the text is typed into the console as if the user had entered it.
                    If silent Then

                        PlusHost1.ExecuteAndReturn(code, False)
                    Else
                        PlusHost1.SendText(code)
                    End If

            End Select
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & Chr(13) & Chr(10) & ex.Source & Chr(13) & Chr(10) & ex.StackTrace)
        End Try
    End Sub


    Friend Sub ExecuteStatementAndReturn(ByVal code As String, ByVal silent As Boolean, ByVal type As TreeEntry.EntryType, ByVal mode As TreeViewSelector.InsertMode, ByVal language As String, ByVal nodeIndex As Integer, ByVal QCPath As String, ByVal nodeFullPath As String)
        ExecuteStatement(code, silent, type, mode, language, nodeIndex, QCPath, nodeFullPath)
        ' The flag is set only after ExecuteStatement returns, and it is set even if that call
        ' logged an error.
        _returnSolutions = True
    End Sub

    Private Sub ShowEmailSetting()
        ' Opens the settings dialog at page 6.
        Me.ShowPSSettings(6)
    End Sub

    ''' <summary>
    ''' Page Up and Page Down stop scrolling the console in every case. The cursor is hidden and the
    ''' AppStarting cursor shown only when the MOW menu is off.
    ''' </summary>
    Private Sub PRV_WaitCursor()
        ct.PGUPDOWNScrollsConsole = False
        If PlusHost1.MOWMenuEnabled Then
            'do nothing
        Else
            ct.HideCursor()
            Me.Cursor = Cursors.AppStarting
        End If

    End Sub
    ''' <summary>
    ''' The default cursor always comes back. For an embedded console the method returns before
    ''' paging and the console cursor are turned back on.
    ''' </summary>
    Private Sub PRV_DefaultCursor()
        Me.Cursor = Cursors.Default
        If ct.isEmbedConsole Then Return
        ct.PGUPDOWNScrollsConsole = True
        ct.ShowCursor()
    End Sub
    Private Sub StopButtonEnable()
        ButtonItemStopExecution.Enabled = True
    End Sub
    Private Sub StopButtonDisable()
        ButtonItemStopExecution.Enabled = False
    End Sub
    Private Sub DisableMonitorTimer()
        TimerRefreshSizeNativeApp.Enabled = False
    End Sub
    Private Sub EnableMonitorTimer()
        ' The stored size is reset to an empty Size before the 200 ms timer starts.
        _oldSize = New System.Drawing.Size()
        TimerRefreshSizeNativeApp.Interval = 200
        TimerRefreshSizeNativeApp.Enabled = True
    End Sub
    Private Sub ShowMini()

        ' The dock layout is saved even when the mini view is then refused. The mini view is
        ' refused on an OS with a major version below 6, or when it is already active.
        SaveDockLayout()
        If Not isVista() Then Return
        If _isActive Then Return
        _isActive = True
        ct.ShowSmall()
        ' Size, position, control-box state and quick-edit mode are kept in the `_bag*` fields so
        ' ShowNormal can put them back. Quick edit is turned off, and the form moves to the
        ' top-left corner at 400 by 300.
        _bagWidth = Me.Width
        _bagHeight = Me.Height
        _bagtop = Me.Top
        _bagleft = Me.Left
        _bagmini = Me.ControlBox
        _bagqedit = ct.QuickEditMode
        ct.QuickEditMode = False
        Me.Width = 400
        Me.Height = 300
        Me.Top = 0
        Me.Left = 0

        MiniModeOn(False)
        ct.AdjustBlank()
    End Sub
    Private Sub ShowNormal()
        If Not isVista() Then Return
        ' Does nothing unless ShowMini has switched the mini view on. Mini mode is only turned off
        ' again if the saved control-box value was non-zero.
        If _isActive Then
            _isActive = False
            ct.ShowNormal()
            Me.Width = _bagWidth
            Me.Height = _bagHeight
            Me.Top = _bagtop
            Me.Left = _bagleft
            If Not _bagmini = 0 Then

                MiniModeOff()
            End If
            ct.QuickEditMode = _bagqedit
            ct.AdjustBlank()
        End If
    End Sub


    Private Function isVista() As Boolean

        ' True for Windows versions from 6.0 up, e.g. 6.1 passes and 5.1 fails.
        Return System.Environment.OSVersion.Version.Major >= 6
    End Function

End Class
