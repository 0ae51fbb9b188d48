' Runs the main window's startup. It confirms PowerShell is present, sizes the ribbon for high DPI
' and attaches global exception and modal handlers. When the stored version differs from the
' running one, it resets the default profile, caches, snippets and dock layout once. It then
' restores the theme, tint, mail settings, autosave, registry and command-line options, window
' geometry, host, dock panes, backups and console placement. Most steps have their own Try, so a
' failure is logged and later steps still run. The whole sequence sits in one outer Try, so the
' form still opens after an unexpected error.
Imports System.Threading
Imports System.IO
Imports DevComponents.DotNetBar
Imports Microsoft.Win32
Imports ActiproSoftware.SyntaxEditor
Imports PSP.PermissionCheck
Imports PSP.Components
Imports PSP.Components.CodeExpansion

Partial Friend Class PSPlusApp
    Inherits DevComponents.DotNetBar.Office2007RibbonForm

    ''' <summary>
    ''' Runs on the UI thread during the form's Load event. The Application.DoEvents calls between
    ''' steps let pending messages, such as splash repaints, run before the next blocking step.
    ''' </summary>
    Private Sub PSPlusApp_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' Nothing else can work without PowerShell, so End stops the process right after the
            ' message box and no later startup step runs.
            If Not PSInstalled() Then
                CLog.WriteLog("PowerShell not available. Fatal")
                meMessageBox("This application requires PowerShell. Please download PowerShell from Microsoft and install it first.", "PowerShell Not Found", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1, False)
                End
            End If


            ' A short-lived Graphics object reads only the horizontal DPI. At 120 or more (1.25 ×
            ' 96, the usual 125% scaling), _120DPI is set and the ribbon is enlarged to 158.
            Dim g As Graphics = Me.CreateGraphics
            If g.DpiX >= 120 Then
                _120DPI = True
            End If
            g.Dispose()
            If _120DPI Then
                ' The height change sits between Suspend and Resume so the ribbon lays out once at
                ' the new size instead of after each change.
                RibbonControlPSP.SuspendLayout()
                RibbonControlPSP.Height = 158
                RibbonControlPSP.RecalcLayout()
                RibbonControlPSP.ResumeLayout()
            End If

            ' Captured before any later code changes the border style, so the stored value is the
            ' one the designer set.
            defaultFormBorderStyle = Me.FormBorderStyle
            _sccDict = UserControlFileSCC1.msscci.MSSCCIList()

            ' These handlers are attached before the heavier steps. Exceptions that later code
            ' leaves uncaught, on the UI thread or elsewhere in the domain, then reach them.
            AddHandler Application.EnterThreadModal, AddressOf EnterThreadModalHandler
            AddHandler Application.LeaveThreadModal, AddressOf LeaveThreadModalHandler
            AddHandler Application.ThreadException, AddressOf ThreadExceptionHandler
            AddHandler AppDomain.CurrentDomain.UnhandledException, AddressOf UnhandledExceptionHandler

            ' RefreshSplash is called through a _RefreshSplash delegate with the first splash
            ' message. The DoEvents that follows lets it paint before the next blocking work.
            Invoke(New _RefreshSplash(AddressOf RefreshSplash), My.Resources.Messages.Splash1)
            Application.DoEvents()
            RibbonControlPSP.SelectedRibbonTabItem = RibbonTabItemHome

            ' Shift is sampled once here and reused later. It opens the diagnose dialog below and
            ' is logged after argument parsing, even if the key has been released by then.
            Dim shiftpressed As Boolean = (ModifierKeys = Keys.Shift)
            ' All four file names sit in the same settings folder. Only the paths are built here;
            ' the files are read elsewhere.
            historyfile = Path.Combine(FolderFactory.GetFolder(PSP.FolderFactory.FolderType.Settings), "history.csv")
            aliasfile = Path.Combine(FolderFactory.GetFolder(PSP.FolderFactory.FolderType.Settings), "alias.csv")
            keyfilename1 = Path.Combine(FolderFactory.GetFolder(PSP.FolderFactory.FolderType.Settings), "whitelist.txt")
            keyfilename2 = Path.Combine(FolderFactory.GetFolder(PSP.FolderFactory.FolderType.Settings), "blacklist.txt")

            If (shiftpressed) Then
                ' The dialog is shown modally, then the field is cleared, so it can appear at most
                ' once in this run.
                dlgDiagnoseOptions.ShowDialog()
                dlgDiagnoseOptions = Nothing
            End If

            PlusHost.main._xmlpath = cGetFolder.GetAppFolder(PermissionChecker.FolderType.XML)
            CreateStartPage()
            CLog.WriteLog("PSPVersion:" & GetUserSettingString(settingprops.PSPVersion))
            CLog.WriteLog("App Version:" & My.Application.Info.Version.ToString)

            If GetUserSettingString(settingprops.PSPVersion) <> My.Application.Info.Version.ToString Then 'This is a new release or first run, do not load dock or find results windows - same for console
                Try
                    bFirstRun = True
                    ' Forces a cache rebuild, since the cache folders are deleted further down.
                    SetUserSettingBoolean(settingprops.DoBuildCache, True)

                    'remove the default profile and replace it with a new copy - only do this when we first start a new version
                    If GetUserSettingString(settingprops.PSPVersion).StartsWith("3") Then
                        ' Reached only when the previously stored version starts with "3". The
                        ' Default profile file is deleted, and LoadUserSettings is then called for
                        ' "Default" with that same path.
                        Dim defaultdir As String = FolderFactory.GetFolder(PSP.FolderFactory.FolderType.Settings)
                        Dim defaultfn As String = Path.Combine(defaultdir, "usersetting_Default.xml")

                        If File.Exists(defaultfn) Then
                            File.Delete(defaultfn)
                        End If
                        LoadUserSettings("Default", defaultfn)
                    End If

                    Try
                        ' Both folders sit under the local application data folder and are deleted
                        ' recursively. They share one Try, so if the first delete throws (for
                        ' example, the folder is absent), the second one is skipped and only a log
                        ' line is written.
                        Dim cachedir As String = Path.Combine(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "PowerShellPlus"), "Cache")
                        Directory.Delete(cachedir, True)
                        Dim manpagesdir As String = Path.Combine(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "PowerShellPlus"), "Manpages")
                        Directory.Delete(manpagesdir, True)
                    Catch ex As Exception
                        CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
                    End Try

                    'copy the system snippets to the user's folder
                    Try
                        ' With overwrite set to False, files the user already has are kept. A
                        ' clash raises an exception that is only logged and does not stop the
                        ' reset.
                        Dim snippetlibrary As String = cGetFolder.GetAppFolder(PermissionChecker.FolderType.Snippets)
                        Dim systemsnippetlibrary As String = FolderFactory.GetFolder(PSP.FolderFactory.FolderType.SnippetSystem)
                        My.Computer.FileSystem.CopyDirectory(systemsnippetlibrary, snippetlibrary, False)
                    Catch ex As Exception
                        CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
                    End Try

                    ' The saved dock layout is removed, so the ToggleBar calls below decide which
                    ' panes show on this version's first start.
                    DeleteDockLayout()
                    Dim templatedir As String = cGetFolder.GetAppFolder(PermissionChecker.FolderType.Templates)
                    Dim newsnippet As String = Path.Combine(templatedir, "default.snippet")
                    Dim orgsnippet As String = Path.Combine(Path.GetDirectoryName(Application.ExecutablePath), "Internal\Templates")
                    orgsnippet = Path.Combine(orgsnippet, "default.snippet")

                    Dim s As CodeSnippet = CodeSnippet.LoadFromXml(newsnippet, False)(0)
                    If s.CodeText = "New Snippets" Then
                        My.Computer.FileSystem.CopyFile(orgsnippet, newsnippet, True)
                    End If

                Catch ex As Exception
                    CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
                End Try

                ' Runs even when the reset block failed, so a failing reset is not retried on the
                ' next start.
                SetUserSettingString(settingprops.PSPVersion, My.Application.Info.Version.ToString) 'set the PSPVersion to the app version so that we won't do this every time
                ' On a new version only the library and system explorer panes start visible. Every
                ' other pane listed here is hidden.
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
            End If
            ' The manual pages and completion cache folders are resolved once here and kept in
            ' fields for later use.
            _manpagesfolder = FolderFactory.GetFolder(PSP.FolderFactory.FolderType.Manpages)
            _cachefolder = FolderFactory.GetFolder(PSP.FolderFactory.FolderType.CodeCompletion)
            ' Database setup runs before LoadEditorDatabase and LoadRemoteDatabase are called
            ' further down.
            Database.SetupInit()
            UserControlSnippets.LoadSnippet()

            WebHelp1.DoInit()
            WebHelp1.updateBackcolor(1)

            ' The help view starts collapsed, with its splitter, topmost button and item hidden.
            WebHelp1.ExpandableSplitter1.Expanded = False
            WebHelp1.ExpandableSplitter1.Visible = False
            WebHelp1.ButtonXTopMost.Visible = False
            WebHelp1.ShowHideItem(False)

            RibbonControlPSP.Expanded = GetUserSettingBoolean(settingprops.RibbonControlPSPExpanded)

            Dim uiStyle As Integer = 0
            ' uiStyle stays 0 unless the helper supplies a stored value. The bounds 0 to 7 match
            ' the eight cases of the Select below.
            GetUserSettingNumeric(settingprops.UIStyle, uiStyle, 0, 7) 'check to see if we have a ui style


            ' Checks the ribbon button that matches the stored style index, so the menu shows the
            ' active theme. An index outside 0–7 checks no button.
            Select Case uiStyle
                Case 0
                    buttonStyleOffice2007Blue.Checked = True
                Case 1
                    buttonStyleOffice2007Silver.Checked = True
                Case 2
                    buttonStyleOffice2007Black.Checked = True
                Case 3
                    buttonVistaGlass.Checked = True
                Case 4
                    ButtonStyleOffice2010Server.Checked = True
                Case 5
                    ButtonStyleOffice2010Blue.Checked = True
                Case 6
                    ButtonStyleOffice2010Black.Checked = True
                Case 7
                    ButtonStyleWindow7.Checked = True
            End Select

            'handle the 2010/11X uiStyles
            If uiStyle > 3 Then
                ' Styles 4 to 7, the 2010 and Windows 7 looks, use the text document image on the
                ' start button; styles 0 to 3 use the other image.
                Office2007StartButton1.Image = My.Resources.Text_Document_24
            Else
                Office2007StartButton1.Image = My.Resources.editorImg38
            End If

            _tabStrip.Style = eTabStripStyle.Office2007Dock
            UserControlStartPage1.tabStripStyle(_tabStrip.Style)


            Dim a As Integer = 0
            ' Each ARGB part is read with bounds 0 to 255, so the FromArgb call below gets values
            ' in range.
            GetUserSettingNumeric(settingprops.UIColorA, a, 0, 255)
            Dim r As Integer = 0
            GetUserSettingNumeric(settingprops.UIColorR, r, 0, 255)
            Dim g1 As Integer = 0
            GetUserSettingNumeric(settingprops.UIColorG, g1, 0, 255)
            Dim b As Integer = 0
            GetUserSettingNumeric(settingprops.UIColorB, b, 0, 255)
            Dim uicolor As System.Drawing.Color = System.Drawing.Color.FromArgb(a, r, g1, b)
            ' The tint is cleared only when all four parts are 0, meaning no tint was stored. For
            ' example, (0,0,0,0) gives Color.Empty, while (255,30,60,90) applies an opaque tint. A
            ' color with alpha 0 but non-zero RGB is still applied.
            If (a = 0 And b = 0 And g1 = 0 And r = 0) Then
                StyleManager1.ManagerColorTint = Drawing.Color.Empty
            Else
                StyleManager1.ManagerColorTint = uicolor
            End If

            ' The integer index is assigned directly, so its numbering must match the style
            ' manager's style values.
            StyleManager1.ManagerStyle = uiStyle

            ' Restores the quick access toolbar arrangement saved as a layout string.
            RibbonControlPSP.QatLayout = GetUserSettingString(settingprops.MainQATSetting)

            'set keytips for quick toolbar
            For i As Integer = 1 To RibbonControlPSP.QuickToolbarItems.Count - 3
                ' Items 1 through Count−3 get key tips "1", "2", and so on. Item 0 and the last
                ' two items get none. With 8 items, indexes 1 to 5 get tips "1" to "5".
                RibbonControlPSP.QuickToolbarItems(i).KeyTips = i.ToString
            Next

            ' The remote execute dialog is given the remote database path. Its update event is
            ' routed to updateRemoteSetting.
            RemoteExecuteDlg.targetpath = _remotedatabasepath
            AddHandler RemoteExecuteDlg.updateRemote, AddressOf updateRemoteSetting

            'Setup error logging 
            AddHandler NotificationProvider.LogError, AddressOf WriteControlError
            ' Errors raised by notifications and by community scripts both end up in
            ' WriteControlError.
            AddHandler CommunityScripts.ErrorLog.LogError, AddressOf WriteControlError

            Try
                ' The mail setting is stored encrypted. An empty raw value, or an empty result
                ' after decryption, gives the built-in defaults. Otherwise the text is split on
                ' "|ESSetting|" into, in order: sender name, sender address, server, timeout,
                ' user, password, port, authentication flag, provider name and an optional SSL
                ' flag.
                Dim test As String = GetUserSettingString(settingprops.EmailSetting)
                If test.Trim.Length = 0 Then
                    SMTPProvider.SenderName = "PowerShellPlus"
                    SMTPProvider.SenderEmailAddress = "myname@isp.com"
                    SMTPProvider.ServerName = "mail.company.com"
                    SMTPProvider.Timeout = 90
                    SMTPProvider.UserName = ""
                    SMTPProvider.Password = ""
                    SMTPProvider.Port = 25
                    SMTPProvider.RequiresAuthentication = False
                    SMTPProvider.ProviderName = "PowershellPlus"
                    SMTPProvider.useSSL = False
                Else
                    test = ClassEncrypt.Decrypt(test)
                    If test.Trim.Length = 0 Then
                        SMTPProvider.SenderName = "PowerShellPlus"
                        SMTPProvider.SenderEmailAddress = "myname@isp.com"
                        SMTPProvider.ServerName = "mail.company.com"
                        SMTPProvider.Timeout = 90
                        SMTPProvider.UserName = ""
                        SMTPProvider.Password = ""
                        SMTPProvider.Port = 25
                        SMTPProvider.RequiresAuthentication = False
                        SMTPProvider.ProviderName = "PowershellPlus"
                        SMTPProvider.useSSL = False
                    Else
                        Dim esarr() As String = test.Split(New String() {"|ESSetting|"}, StringSplitOptions.None)

                        ' Timeout, port and the flags are converted from strings by implicit
                        ' Visual Basic conversion. A bad value, or fewer parts than expected,
                        ' throws and lands in the catch, which resets every field.
                        SMTPProvider.SenderName = esarr(0)
                        SMTPProvider.SenderEmailAddress = esarr(1)
                        SMTPProvider.ServerName = esarr(2)
                        SMTPProvider.Timeout = esarr(3)
                        SMTPProvider.UserName = esarr(4)
                        SMTPProvider.Password = esarr(5)
                        SMTPProvider.Port = esarr(6)
                        SMTPProvider.RequiresAuthentication = esarr(7)
                        SMTPProvider.ProviderName = esarr(8)
                        If (esarr.Length > 10) Then
                            SMTPProvider.useSSL = esarr(9)
                        Else
                            SMTPProvider.useSSL = False
                        End If
                    End If
                End If
            Catch ex As Exception
                ' Fields already set from a partly parsed setting are all overwritten here, so a
                ' failed parse never leaves a mix of stored and default values.
                SMTPProvider.SenderName = "PowerShellPlus"
                SMTPProvider.SenderEmailAddress = "myname@isp.com"
                SMTPProvider.ServerName = "mail.company.com"
                SMTPProvider.Timeout = 90
                SMTPProvider.UserName = ""
                SMTPProvider.Password = ""
                SMTPProvider.Port = 25
                SMTPProvider.RequiresAuthentication = False
                SMTPProvider.ProviderName = "PowershellPlus"
                SMTPProvider.useSSL = False
            End Try

            Application.DoEvents()

            ' A blank document tab is created before the recent-file list is set up, with DoEvents
            ' between them so the tab paints.
            CreateBlankTab()
            Application.DoEvents()
            InitRecents()

            Dim i2 As Integer = 0
            ' The interval is in minutes, from 1 to 60, with a fallback of 5 when the helper
            ' returns False. For example, 5 gives 5 × 60 × 1000 = 300000 ms. The timer runs only
            ' if document autosave is switched on.
            If Not GetUserSettingNumeric(settingprops.AutoSaveInterval, i2, 1, 60) Then
                i2 = 5
            End If
            TimerAutoSave.Interval = i2 * 60 * 1000
            TimerAutoSave.Enabled = GetUserSettingBoolean(settingprops.AutoSaveDocuments)


            UserControlStartPage1.InitRecents(_recentsfile)
            UserControlStartPage1.InitNews()
            ' Ctrl is sampled separately from Shift. Holding it at this moment turns on doLog, and
            ' _mainapp then exposes this form to other code.
            doLog = (ModifierKeys = Keys.Control)
            _mainapp = Me

            UserControlCommandHistory.FilterIdenticalCommandsToolStripMenuItem.Checked = GetUserSettingBoolean(settingprops.DoNotFilterIdenticalHistory)
            UserControlCommandHistory.FilterCommandsWithErrorsToolStripMenuItem.Checked = GetUserSettingBoolean(settingprops.FilterErrorCommands)

            CLog.WriteLog("Logging for consoleapp initialized")
            ' loaded becomes True here, before the host, dock layout and panes are set up.
            ' Anything that checks this flag sees True from this point on.
            loaded = True

            isAdmin = _isAdmin()
            If isAdmin Then
                CLog.WriteLog("User is Admin")
            End If

            Dim RegKeyPSP As RegistryKey
            Dim val As Integer
            ' The key is opened read-only. No key gives isSTA 0. A value of 1 gives 1. Any other
            ' value gives 2, including a missing value, because converting Nothing to Integer
            ' yields 0. A value that cannot be converted is only logged, and isSTA keeps its
            ' previous value.
            RegKeyPSP = Registry.CurrentUser.OpenSubKey("Software\Melretro\PowerShellPlus", False)
            If Not RegKeyPSP Is Nothing Then
                val = -1
                Try
                    val = CType(RegKeyPSP.GetValue("STAdefault"), Integer) 'not sure what type to expect
                    If val = 1 Then
                        isSTA = 1
                    Else
                        isSTA = 2
                    End If
                Catch ex As Exception
                    CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
                End Try
                RegKeyPSP.Close()
            Else
                isSTA = 0
            End If
            ' Index 0 is the executable path, so parsing starts at 1, and names are matched in
            ' lowercase. Options that take a value advance i past it. When such an option is the
            ' last argument, its value is absent and nothing is stored for it. Unknown arguments
            ' are ignored.
            For i = 1 To Environment.GetCommandLineArgs().Length - 1
                Dim s As String = Environment.GetCommandLineArgs()(i)
                Select Case s.ToLower
                    Case "-editor"
                        CLog.WriteLog("parameter -editor present")
                        _isEditorlaunch = True
                        If (i < Environment.GetCommandLineArgs().Length - 1) Then
                            _editorLaunchFile = Environment.GetCommandLineArgs()(i + 1)
                            i += 1
                        End If
                    Case "-noprofile"
                        CLog.WriteLog("parameter -noprofile present")
                        _noProfile = True

                    Case "-psconsolefile"
                        CLog.WriteLog("parameter -psconsolefile present")
                        If (i < Environment.GetCommandLineArgs().Length - 1) Then
                            _consolefile = Environment.GetCommandLineArgs()(i + 1)
                            i += 1
                        End If

                    Case "-command"
                        CLog.WriteLog("parameter -command present")
                        If (i < Environment.GetCommandLineArgs().Length - 1) Then
                            ' The script gets the call operator prefix. For example, "-command
                            ' C:\s.ps1" gives "& C:\s.ps1". Trim can only strip trailing spaces
                            ' here, since the text always starts with "&".
                            _cmdscript = "& " + Environment.GetCommandLineArgs()(i + 1)
                            _cmdscript = _cmdscript.Trim
                            i += 1
                        End If
                End Select
            Next
            If (shiftpressed) Then
                CLog.WriteLog("SHIFT start")
            End If

            'apply user settings
            Try
                CLog.WriteLog("loading user settings")
                ' Window geometry is restored only when both LoadSettings and SaveWindowPosition
                ' are on. Passing Me.Height and the other properties ByRef writes the read value
                ' back to the property. Left and Top are bounded by the primary screen's working
                ' area.
                If GetUserSettingBoolean(settingprops.LoadSettings) Then
                    CLog.WriteLog("applying settings")
                    ApplySettings()

                    'check for useful parameters
                    If GetUserSettingBoolean(settingprops.SaveWindowPosition) Then
                        CLog.WriteLog("restoring window position")
                        GetUserSettingNumeric(settingprops.FormHeight, Me.Height, 100, 100000)
                        GetUserSettingNumeric(settingprops.FormLeft, Me.Left, 0, System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Width)
                        GetUserSettingNumeric(settingprops.FormTop, Me.Top, 0, System.Windows.Forms.Screen.PrimaryScreen.WorkingArea.Height)
                        GetUserSettingNumeric(settingprops.FormWidth, Me.Width, 200, 100000)
                        If (GetUserSettingBoolean(settingprops.Maximized)) Then
                            CLog.WriteLog("restoring window state")
                            Me.WindowState = FormWindowState.Maximized
                        End If
                    End If
                End If
            Catch ex As Exception
                CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
            End Try

            Invoke(New _RefreshSplash(AddressOf RefreshSplash), My.Resources.Messages.Splash3)
            ' Run-elevated is enabled only for a non-admin user on Vista or later. The privileges
            ' warning label is enabled only for an admin user.
            If (isAdmin) Then
                If Not isVista() Then
                    CLog.WriteLog("no vista")
                    ButtonItemRunElevated.Enabled = False
                Else
                    CLog.WriteLog("vista")
                    ButtonItemRunElevated.Enabled = False
                End If
                LabelItemPrivilegesWarning.Enabled = True
            Else
                If Not isVista() Then
                    CLog.WriteLog("no vista")
                    ButtonItemRunElevated.Enabled = False
                Else
                    CLog.WriteLog("vista")
                    ButtonItemRunElevated.Enabled = True
                End If

                LabelItemPrivilegesWarning.Enabled = False
            End If

            ' Stop is disabled because nothing is running yet at startup.
            ButtonItemStopExecution.Enabled = False

            CLog.WriteLog("Initializing Host")
            'initialize the PSHost
            PlusHost1.Init(_initObjects, Me)
            PlusHost1.ContextMenuImageList = ImageListIntellisense

            'define trigger keys for intellisense
            CLog.WriteLog("defining trigger keys")
            ' Tab, hyphen, dot and dollar typed in the console open completion.
            ct.AddTrigger(vbTab)
            ct.AddTrigger("-")
            ct.AddTrigger(".")
            ct.AddTrigger("$")

            CLog.WriteLog("Initializing Dock Layout")
            DotNetBarManager1.SuspendLayout = True

            CLog.WriteLog("loading previous dock layout")
            LoadDockLayout(_designdata)

            ' All print commands start disabled.
            Button_MainMenu_Print.Enabled = False
            Button_PrintMenu_Print.Enabled = False
            Button_PrintMenu_PrintPreview.Enabled = False
            Button_PrintMenu_QuickPrint.Enabled = False
            ' When the help setting is on, or on a version's first run, the getting-started pane
            ' is shown and the editing commands are disabled. Otherwise the pane is hidden, the
            ' editing commands are enabled and the console pane is set up.
            If GetUserSettingBoolean(settingprops.OpenHelpAutomatically) Or bFirstRun Then
                DockContainerItemGettingStarted.Visible = True
                ButtonItemStartPage.Checked = DockContainerItemGettingStarted.Visible
                ButtonItemFind.Enabled = False
                ButtonItemReplace.Enabled = False
                ButtonItemFormat.Enabled = False
                ButtonItemTabtoSpace.Enabled = False
                ButtonItemCut.Enabled = False
            Else
                DockContainerItemGettingStarted.Visible = False
                ButtonItemStartPage.Checked = DockContainerItemGettingStarted.Visible
                ButtonItemFind.Enabled = True
                ButtonItemReplace.Enabled = True
                ButtonItemFormat.Enabled = True
                ButtonItemTabtoSpace.Enabled = True
                ButtonItemCut.Enabled = True
                ButtonItemConsole.Enabled = False
                ' The console pane is shown and then hidden, leaving it hidden. The two console
                ' flags are then set.
                ToggleBar(PanelConsoleM, True)
                ToggleBar(PanelConsoleM, False)
                ConsoleMAutoHide = False
                consoleMVisable = True

            End If
            Try
                ' Both databases share one Try, so a failure loading the editor database also
                ' skips the remote one.
                Database.LoadEditorDatabase(_editordatabasepath)
                Database.LoadRemoteDatabase(_remotedatabasepath)
            Catch exp As Exception
                CLog.WriteLog("Exception in Load: " & exp.Message & vbCrLf & exp.Source & vbCrLf & exp.StackTrace)
            End Try

            ButtonItemLibraryView.Visible = True

            DotNetBarManager1.SuspendLayout = False

            'Added DockBar.HideFloatingInactive = False for each control so that docking will work properly
            TryCast(UserControlVar.Parent.Parent, DevComponents.DotNetBar.Bar).HideFloatingInactive = False
            ' Each pane's grandparent is expected to be a dock Bar. If TryCast returns Nothing,
            ' the property access throws to the outer catch and the remaining startup steps are
            ' skipped.
            TryCast(QuickClickLibrary.Parent.Parent, DevComponents.DotNetBar.Bar).HideFloatingInactive = False
            TryCast(UserControlRemote.Parent.Parent, DevComponents.DotNetBar.Bar).HideFloatingInactive = False
            TryCast(UserControlCommandHistory.Parent.Parent, DevComponents.DotNetBar.Bar).HideFloatingInactive = False
            TryCast(PanelConsoleM.Parent.Parent, DevComponents.DotNetBar.Bar).HideFloatingInactive = False
            TryCast(UserControlSnippets.Parent.Parent, DevComponents.DotNetBar.Bar).HideFloatingInactive = False
            TryCast(UserControlFileSCC1.Parent.Parent, DevComponents.DotNetBar.Bar).HideFloatingInactive = False
            TryCast(SystemExplorer.Parent.Parent, DevComponents.DotNetBar.Bar).HideFloatingInactive = False
            TryCast(UserControlCallStack1.Parent.Parent, DevComponents.DotNetBar.Bar).HideFloatingInactive = False
            TryCast(UserControlBreakpoint1.Parent.Parent, DevComponents.DotNetBar.Bar).HideFloatingInactive = False
            TryCast(UserControlBookmark1.Parent.Parent, DevComponents.DotNetBar.Bar).HideFloatingInactive = False
            TryCast(UserControlFindResults1.Parent.Parent, DevComponents.DotNetBar.Bar).HideFloatingInactive = False

            'check to see if the scripts were signed with a code sign cert, if so make sure it still exists
            Dim certcol As Security.Cryptography.X509Certificates.X509Certificate2Collection
            Dim timestampcertfound As Security.Cryptography.X509Certificates.X509Certificate2Collection
            CLog.WriteLog("searching code sign cert")
            Try
                ' A stored thumbprint is looked up in the current user's personal store. If it is
                ' not found, certSignature is cleared so no later step uses it. A certificate
                ' without a private key is only logged, and its thumbprint is kept.
                certSignature = GetUserSettingString(settingprops.CertHash)

                If certSignature <> "" Then
                    CLog.WriteLog("code sign cert was used")
                    Dim store As New System.Security.Cryptography.X509Certificates.X509Store("MY", System.Security.Cryptography.X509Certificates.StoreLocation.CurrentUser)
                    store.Open(System.Security.Cryptography.X509Certificates.OpenFlags.OpenExistingOnly)
                    certcol = store.Certificates
                    ' The store can be closed right away because Find below works on the
                    ' collection already read.
                    store.Close()

                    ' validOnly is False, so an expired or untrusted certificate still counts as
                    ' found.
                    timestampcertfound = certcol.Find(System.Security.Cryptography.X509Certificates.X509FindType.FindByThumbprint, certSignature, False)
                    If timestampcertfound.Count = 0 Then
                        certSignature = ""
                        CLog.WriteLog("cert not found")
                    Else
                        'cert exists, but see if the private key is still available
                        If Not timestampcertfound.Item(0).HasPrivateKey Then
                            CLog.WriteLog("cert has no private key")
                        Else
                            CLog.WriteLog("cert found")
                        End If
                    End If
                End If
            Catch ex As Exception
                CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
            End Try


            CLog.WriteLog("Adjusting Console")
            'AutoSizeHorizontal
            If GetUserSettingBoolean(settingprops.AutoSizeHorizontal) Then
                CLog.WriteLog("shrink to fit")
                ShrinkToFit()
            Else
                CLog.WriteLog("adjusting console size")
                ct.UpdateSize(False)
                ct.AdjustBlank()
            End If


            CLog.WriteLog("Setting Form Properties")
            CLog.WriteLog("init menu defaults")

            Try
                ' Both navigation panes load with the same splash text, each in its own Try, so
                ' one failing does not stop the other.
                Invoke(New _RefreshSplash(AddressOf RefreshSplash), "Loading Solutions...")
                QuickClickLibrary.NavLoad()
                QuickClickLibrary.LoadPreviousPanes()
            Catch exp As Exception
                CLog.WriteLog("Error :" & exp.Message & vbCrLf & exp.Source & vbCrLf & exp.StackTrace)
            End Try

            Try
                Invoke(New _RefreshSplash(AddressOf RefreshSplash), "Loading Solutions...")
                SystemExplorer.NavLoad()
                SystemExplorer.LoadPreviousPanes()
            Catch exp As Exception
                CLog.WriteLog("Error :" & exp.Message & vbCrLf & exp.Source & vbCrLf & exp.StackTrace)
            End Try

            ' The form's handle is passed to the host's static main, and the client size is
            ' recorded for later layout use.
            PSP.Components.PlusHost.main._mainhandle = Me.Handle
            _formheight = Me.ClientRectangle.Height
            _formwidth = Me.ClientRectangle.Width

            Try
                CLog.WriteLog("init sliding editor")
            Catch
            End Try
            ' Colors are adjusted for the form first and then for the console color panel.
            AdjustColor()
            ct.AdjustColorPanel()
            WER.ManageWER.DisableWER()

            Try
                'initialize globals
                _formhwnd = CInt(Me.Handle)
                CLog.WriteLog("update check timer enabled")
                ' Starts the console control's timer once the host and layout are ready.
                ct.Timer1.Enabled = True
                CLog.WriteLog("initializing drag & drop")
                ' The CopyData object is attached to this form's window handle and given a named
                ' channel, so data sent to that channel reaches this window.
                copyData = New PSP.Components.IPC.CopyData
                copyData.AssignHandle(Me.Handle)
                copyData.Channels.Add("PowerShellPlusEditor")
                Try
                    ' Has its own Try so a keyword file problem does not skip the view-state sync
                    ' below.
                    LoadAuthorizedKeywords()
                Catch ex As Exception
                    CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
                End Try

                ButtonItemE2.Enabled = True
                ' For each pane, the view button is checked only when the pane sits in a Bar and
                ' its dock item is visible; otherwise it is unchecked.
                If (TypeOf (UserControlCommandHistory.Parent.Parent) Is DevComponents.DotNetBar.Bar) Then
                    ButtonItemHistoryView.Checked = (TryCast(UserControlCommandHistory.Parent, DevComponents.DotNetBar.PanelDockContainer)).DockContainerItem.Visible
                Else
                    ButtonItemHistoryView.Checked = False
                End If

                If (TypeOf (UserControlVar.Parent.Parent) Is DevComponents.DotNetBar.Bar) Then
                    ButtonItemVariablesView.Checked = (TryCast(UserControlVar.Parent, DevComponents.DotNetBar.PanelDockContainer)).DockContainerItem.Visible
                Else
                    ButtonItemVariablesView.Checked = False
                End If

                If (TypeOf (SystemExplorer.Parent.Parent) Is DevComponents.DotNetBar.Bar) Then
                    ButtonItemSystemExplorerView.Checked = (TryCast(SystemExplorer.Parent, DevComponents.DotNetBar.PanelDockContainer)).DockContainerItem.Visible
                Else
                    ButtonItemSystemExplorerView.Checked = False
                End If
                If (TypeOf (QuickClickLibrary.Parent.Parent) Is DevComponents.DotNetBar.Bar) Then
                    ButtonItemLibraryView.Checked = (TryCast(QuickClickLibrary.Parent, DevComponents.DotNetBar.PanelDockContainer)).DockContainerItem.Visible
                Else
                    ButtonItemLibraryView.Checked = False
                End If
                If (TypeOf (UserControlRemote.Parent.Parent) Is DevComponents.DotNetBar.Bar) Then
                    ButtonItemRemotingView.Checked = (TryCast(UserControlRemote.Parent, DevComponents.DotNetBar.PanelDockContainer)).DockContainerItem.Visible
                Else
                    ButtonItemRemotingView.Checked = False
                End If
                If (TypeOf (UserControlSnippets.Parent.Parent) Is DevComponents.DotNetBar.Bar) Then
                    ButtonItemSnippetsView.Checked = (TryCast(UserControlSnippets.Parent, DevComponents.DotNetBar.PanelDockContainer)).DockContainerItem.Visible
                Else
                    ButtonItemSnippetsView.Checked = False
                End If
                If (TypeOf (UserControlFileSCC1.Parent.Parent) Is DevComponents.DotNetBar.Bar) Then
                    ButtonItemSourceControlView.Checked = (TryCast(UserControlFileSCC1.Parent, DevComponents.DotNetBar.PanelDockContainer)).DockContainerItem.Visible
                Else
                    ButtonItemSourceControlView.Checked = False
                End If
                If (TypeOf (UserControlFindResults1.Parent.Parent) Is DevComponents.DotNetBar.Bar) Then
                    ButtonItemFindResultsView.Checked = (TryCast(UserControlFindResults1.Parent, DevComponents.DotNetBar.PanelDockContainer)).DockContainerItem.Visible
                Else
                    ButtonItemFindResultsView.Checked = False
                End If

                If (TypeOf (PanelConsoleM.Parent.Parent) Is DevComponents.DotNetBar.Bar) Then
                    ' The console button follows the saved console state rather than dock
                    ' visibility, and the pane is toggled to match that state.
                    ButtonItemConsole.Checked = GetUserSettingBoolean(settingprops.MConsoleState)
                    ToggleBar(PanelConsoleM, GetUserSettingBoolean(settingprops.MConsoleState))
                Else
                    ButtonItemConsole.Checked = False
                End If

                If (TypeOf (UserControlCallStack1.Parent.Parent) Is DevComponents.DotNetBar.Bar) Then
                    ButtonItemCallStackView.Checked = (TryCast(UserControlCallStack1.Parent, DevComponents.DotNetBar.PanelDockContainer)).DockContainerItem.Visible
                Else
                    ButtonItemCallStackView.Checked = False
                End If

                If (TypeOf (UserControlBreakpoint1.Parent.Parent) Is DevComponents.DotNetBar.Bar) Then
                    ButtonItemBreakpointsView.Checked = (TryCast(UserControlBreakpoint1.Parent, DevComponents.DotNetBar.PanelDockContainer)).DockContainerItem.Visible
                Else
                    ButtonItemBreakpointsView.Checked = False
                End If
                If (TypeOf (UserControlBookmark1.Parent.Parent) Is DevComponents.DotNetBar.Bar) Then
                    ButtonItemBookmarksView.Checked = (TryCast(UserControlBookmark1.Parent, DevComponents.DotNetBar.PanelDockContainer)).DockContainerItem.Visible
                Else
                    ButtonItemBookmarksView.Checked = False
                End If

                'AutoSizeHorizontal
                Try
                    ' Sizing runs again now that pane visibility and console state have been
                    ' restored.
                    If GetUserSettingBoolean(settingprops.AutoSizeHorizontal) Then
                        ShrinkToFit()
                    Else
                        ct.UpdateSize(False)
                        ct.AdjustBlank()
                    End If
                Catch ex As Exception
                    CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
                End Try

                ' ct has one parent at a time. It is removed from one container and added to the
                ' other: the docked console tab when that tab is selected, which also stops the
                ' bar from hiding, or otherwise the panel, where it is flagged as embedded.
                If BarMainApp.SelectedDockContainerItem.Text = "Console" Then
                    BarMainApp.CanHide = False
                    PanelConsoleM.Controls.Remove(ct)
                    PanelDockContainerConsole.Controls.Add(ct) 'this is to prevent a form close error
                    ct.isEmbedConsole = False
                Else
                    BarMainApp.CanHide = True
                    PanelDockContainerConsole.Controls.Remove(ct)
                    PanelConsoleM.Controls.Add(ct)
                    ct.isEmbedConsole = True
                End If
                ' Only the first instance handles backups. The first pass deletes files whose
                ' names contain ".exe". The second pass lists the folder again, opens each
                ' remaining file as a document and then deletes it. A failed delete is only
                ' logged, so that file is opened again on the next start.
                If firstInstance Then
                    Dim backupdir As String = FolderFactory.GetFolder(PSP.FolderFactory.FolderType.Backup)

                    For Each fn As String In Directory.GetFiles(backupdir)
                        If fn.ToLower.Contains(".exe") Then
                            Try
                                If File.Exists(fn) Then
                                    File.Delete(fn)
                                End If
                            Catch ex As Exception
                                CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
                            End Try
                        End If
                    Next

                    For Each fn As String In Directory.GetFiles(backupdir)
                        OpenFile(fn, True)
                        Try
                            If File.Exists(fn) Then
                                File.Delete(fn)
                            End If
                        Catch ex As Exception
                            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
                        End Try
                    Next
                End If
                Try
                    If GetUserSettingBoolean(settingprops.MiniModeOnOFF) Then
                        ' The Console tab is selected before MiniModeOn, so mini mode starts from
                        ' the console view.
                        BarMainApp.SelectedDockContainerItem = DockContainerItemConsole
                        MiniModeOn()
                    End If
                Catch ex As Exception
                    CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
                End Try

                Try 'restore custom navigation pane  
                    GetUserSettingsNavigationPane1()
                Catch ex As Exception
                    CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
                End Try

                Try
                    LoadHelpWindow()
                Catch ex As Exception
                    CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
                End Try
                Try
                    ' The Insert and Extended mode bits are added with Or, keeping every bit
                    ' already set.
                    PSP.RalleNix.PowerShell.ConsoleControl.ConsoleMode = PSP.RalleNix.PowerShell.ConsoleControl.ConsoleMode Or NativeAPI.Native.ConsoleModes.Insert Or NativeAPI.Native.ConsoleModes.Extended
                Catch ex As Exception
                    CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
                End Try

                ' Files from the last session reopen only when the setting is on.
                If GetUserSettingBoolean(settingprops.OpenLastOpened) Then
                    InitLastOpened()
                End If

            Catch exp As Exception
                CLog.WriteLog("Exception in Load: " & exp.Message & vbCrLf & exp.Source & vbCrLf & exp.StackTrace)
            End Try

            ' The runspace push and pop handlers are attached last. An error escaping an earlier
            ' step that has no inner Try skips them.
            AddHandler PlusHost1.PSPlusHost.ePopRunspace, AddressOf ePopRunspace
            AddHandler PlusHost1.PSPlusHost.ePushRunspace, AddressOf ePushRunspace

        Catch ex As Exception
            ' Any error not handled inside is only logged. The form then finishes loading with
            ' whatever state was set before the failure.
            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        End Try
    End Sub


End Class
