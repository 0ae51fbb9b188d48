' Wraps the PowerShell host component PlusHost1 for the main ribbon form. Thin wrapper methods
' pass execution, alias, cmdlet and completion requests to PlusHost1; the Execute wrappers log
' exceptions and return Nothing instead of throwing. Files sent from another process arrive
' through the copyData handler and are opened one by one. The constructor sets up the named mutex,
' probes the engine version, decides whether to show the splash screen and then builds the
' components. Timers handle deferred focus, console resizing, working-set tuning, clearing a
' start-up message and autosaving modified editor tabs to the backup folder, and several of them
' stop themselves on entry so work is not repeated.
Imports RalleNix.IPC.RalleNix.Stub.SimpleIPC
Imports System.Runtime.InteropServices
Imports System.ComponentModel
Imports System.Threading
Imports DevComponents.DotNetBar
Imports System.Text
Imports ActiproSoftware.SyntaxEditor
Imports System.IO
Imports System.Xml
Imports PSP.Infrastructure.Security.Licensing
Imports PSP.SharedControls
Imports System.Management.Automation
Imports PSP.Components.PlusHost
Imports PSP.Components
Imports PSP.ClientObjects
Imports ActiproSoftware.Win32
Imports Microsoft.Win32.SafeHandles
Imports ActiproSoftware.Products.SyntaxEditor
Imports System.ComponentModel.Design
Imports System.Xml.Serialization
Imports PSP.PlusCommand
Imports DevComponents.DotNetBar.SuperGrid
Imports ActiproSoftware.SyntaxEditor.Addons.Web
Imports DevComponents.Editors

Partial Friend Class PSPlusApp
    Inherits DevComponents.DotNetBar.Office2007RibbonForm


        ''' <summary>
        ''' Its DataReceived event is routed to copyData_DataReceived through WithEvents, so that
        ''' handler only fires once a CopyData instance has been assigned here.
        ''' </summary>
        Private WithEvents copyData As PSP.Components.IPC.CopyData = Nothing

        Private Sub copyData_DataReceived(ByVal sender As Object, ByVal e As PSP.Components.IPC.DataReceivedEventArgs) Handles copyData.DataReceived
            Try
                ' Messages on any other channel name are ignored. The payload is cast with
                ' DirectCast, so a payload of another type throws InvalidCastException, which the
                ' Catch below logs.
                If e.ChannelName.Equals("PowerShellPlusEditor") Then

                    Dim data As PowerShellPlusFile = DirectCast(e.Data, PowerShellPlusFile)
                    CLog.WriteLog("PowerShellPlusEditor :" & data.CommandLine.ToString)
                    ' The command line holds several paths separated by tabs, so "a.ps1<Tab>b.ps1"
                    ' gives two entries that are opened in that order. Entries that don't exist as
                    ' files are skipped, including empty strings left by two tabs in a row.
                    Dim files As String() = (Split(data.CommandLine, ControlChars.Tab))
                    For Each myfile As String In files
                        If File.Exists(myfile) Then
                            OpenFile(myfile)
                        End If
                    Next
                End If

            Catch ex As Exception
                ' An exception thrown by OpenFile ends the loop, so paths after the failing one
                ' are not opened; the error is only logged.
                CLog.WriteLog("Error :" & ex.Message & ControlChars.CrLf & ex.Source & ControlChars.CrLf & ex.StackTrace)
            End Try
        End Sub


#Region "Host"

        ''' <summary>
        ''' Runs code through PlusHost1.ExecuteEvent. Any exception is logged and Nothing is
        ''' returned, so callers must check for Nothing before enumerating the result.
        ''' </summary>
        Friend Function ExecuteSilentWait(ByVal code As String) As System.Collections.ObjectModel.Collection(Of PSObject)
            Dim ret As System.Collections.ObjectModel.Collection(Of PSObject) = Nothing
            Try
                ret = PlusHost1.ExecuteEvent(code)
            Catch ex As Exception
                CLog.WriteLog("Error :" & ex.Message & ControlChars.CrLf & ex.Source & ControlChars.CrLf & ex.StackTrace)
            End Try
            Return ret
        End Function

        ''' <summary>
        ''' Same error handling as ExecuteSilentWait, but the call goes through PlusHost1.ExecuteUI;
        ''' the result is Nothing on failure.
        ''' </summary>
        Friend Function ExecuteUI(ByVal code As String) As System.Collections.ObjectModel.Collection(Of PSObject)
            Dim ret As System.Collections.ObjectModel.Collection(Of PSObject) = Nothing
            Try
                ret = PlusHost1.ExecuteUI(code)
            Catch ex As Exception
                CLog.WriteLog("Error :" & ex.Message & ControlChars.CrLf & ex.Source & ControlChars.CrLf & ex.StackTrace)
            End Try
            Return ret
        End Function

        ''' <summary>
        ''' Same pattern again, using plain PlusHost1.Execute.
        ''' </summary>
        Friend Function ExecuteSilent(ByVal code As String) As System.Collections.ObjectModel.Collection(Of PSObject)
            Dim ret As System.Collections.ObjectModel.Collection(Of PSObject) = Nothing
            Try
                ret = PlusHost1.Execute(code)
            Catch ex As Exception
                CLog.WriteLog("Error :" & ex.Message & ControlChars.CrLf & ex.Source & ControlChars.CrLf & ex.StackTrace)
            End Try
            Return ret
        End Function

#End Region

        ''' <summary>
        ''' GetAlias and GetCmdlet have no error handling, so exceptions from PlusHost1 reach the
        ''' caller.
        ''' </summary>
        Friend Function GetAlias() As System.Collections.ObjectModel.Collection(Of System.Management.Automation.PSObject)
            Return PlusHost1.GetAlias()
        End Function

        Friend Function GetCmdlet() As System.Collections.ObjectModel.Collection(Of System.Management.Automation.PSObject)
            Return PlusHost1.GetCmdlet()
        End Function

        Friend Function GetContextMenu(ByVal sentence As String, ByVal remainingsentence As String, ByVal triggername As String, ByRef lastword As String, ByRef addQuotes As String, ByVal moreToFollow As Boolean, ByRef offset As String) As Object
            Return PlusHost1.GetContextMenu(sentence, remainingsentence, triggername, lastword, addQuotes, moreToFollow, offset)
        End Function

        ''' <summary>
        ''' The completion menu images come from this form's own ImageListIntellisense and not from
        ''' PlusHost1.
        ''' </summary>
        Friend Function GetContextMenuImageList() As System.Windows.Forms.ImageList
            Return ImageListIntellisense
        End Function

        ''' <summary>
        ''' Unlike the Execute wrappers above, this has no Try block, so a failure in
        ''' ExecuteAsString propagates to the caller.
        ''' </summary>
        Friend Function ExecuteSilentReturnString(ByVal code As String) As String
            Return PlusHost1.ExecuteAsString(code)
        End Function

        ''' <summary>
        ''' When ct.isSelection() is True, ct.SendEsc() runs before the host is acquired. The
        ''' Boolean from PlusHost1.AcquireHost is returned unchanged.
        ''' </summary>
        Friend Function AcquireHost() As Boolean
            If ct.isSelection() Then

                ct.SendEsc()
            End If

            Return PlusHost1.AcquireHost()
        End Function

        ''' <summary>
        ''' Input still waiting in the console input buffer is discarded before the host is
        ''' released, so keystrokes typed in the meantime are not read afterwards.
        ''' </summary>
        Friend Sub ReleaseHost()
            ' Using disposes the input handle as soon as the flush has run.
            Using safeHandle As SafeFileHandle = PSP.ST.Components.ConsoleControl.GetInputHandle()
                PSP.ST.Components.ConsoleControl.FlushConsoleInputBuffer(safeHandle)
            End Using

            PlusHost1.ReleaseHost()
        End Sub

        ''' <summary>
        ''' Sets the UI state to Idle and releases the host, then sends the Escape key once and
        ''' types code followed by a carriage return, so the command is entered as if typed at the
        ''' prompt. Because code is an Object joined to a String with &amp;, it must convert to
        ''' text.
        ''' </summary>
        Friend Sub RunCommand(ByVal code As Object)
            PSP.Components.PlusHost.main.UIState = PSP.Components.PlusHost.main.UIStateModes.Idle
            Me.PlusHost1.ReleaseHost()

            'Escape key
            Call NativeAPI.Native.SendVKCode(&H1B, 1)
            ' The trailing carriage return submits the typed line.
            Me.PlusHost1.SendText(code & ControlChars.Cr)

        End Sub

        Friend Sub SetDebugState(ByVal state As Integer)
            PlusHost1.SetDebugState(state)
        End Sub

        Friend Sub SetDebugControl(ByVal control As Object)
            PlusHost1.SetDebugControl(control)
        End Sub

        ''' <summary>
        ''' Ends the host session. When the debugger is involved, it first signals the debugger to
        ''' exit and waits briefly before calling PlusHost1.ExitSession.
        ''' </summary>
        Friend Sub ExitSession()
            Dim debuggerActive As Boolean = False


            ' The active and suspended states both set debugShouldExit and mark debuggerActive.
            ' Any other state leaves both unchanged.
            Select Case PSP.Components.PlusHost.main.debugState
                Case PSP.Components.PlusHost.main.Enumdebugstate.active
                    PSP.Components.PlusHost.main.debugShouldExit = True
                    debuggerActive = True
                Case PSP.Components.PlusHost.main.Enumdebugstate.suspended
                    PSP.Components.PlusHost.main.debugShouldExit = True
                    debuggerActive = True
            End Select
            ' If the host is blocked reading input, character 5 is sent to the console first.
            ' Without the debugger, an empty line is also written to the console.
            If PSP.Components.PlusHost.main.isReading Then

                If debuggerActive Then
                    ct.SendTextToConsole(ChrW(5), False)

                    ' DoEvents lets the messages queued by that send be processed before the exit
                    ' steps below.
                    Application.DoEvents()
                Else

                    ct.SendTextToConsole(ChrW(5), False)
                    Console.WriteLine("")


                End If

            End If
            ' On the debugger path, the code waits 10 ms and pumps messages, then re-reads
            ' debugState. PlusHost1.ExitSession is called only if the state is still active or
            ' suspended, so a debugger that has already left is not exited a second time from
            ' here.
            If debuggerActive Then

                System.Threading.Thread.Sleep(10)
                Application.DoEvents()

                Select Case PSP.Components.PlusHost.main.debugState
                    Case PSP.Components.PlusHost.main.Enumdebugstate.active, PSP.Components.PlusHost.main.Enumdebugstate.suspended
                        PlusHost1.ExitSession()
                End Select

            Else
                PlusHost1.ExitSession()
            End If

        End Sub

        Public Function Master() As PSPlusApp
            Return Me
        End Function

        Public Function GetRibbonControl() As Object
            Return RibbonControlPSP
        End Function

        ''' <summary>
        ''' Order matters here. The mutex and version probe run before InitializeComponent, and
        ''' firstInstance is copied to QuickClickLibrary and SystemExplorer only after
        ''' InitializeComponent has created those controls.
        ''' </summary>
        Public Sub New()
            Dim strPSMajor As String
            Dim strPSVersion As String

            Try
                ' Creates or opens the named mutex without taking ownership. firstInstance becomes
                ' False when the mutex already exists, and in that case this instance closes its
                ' handle at once. Errors are logged and construction continues.
                mut = New Mutex(False, strSystemMutex, firstInstance)
                If Not firstInstance Then
                    mut.Close()
                End If
            Catch ex As Exception
                CLog.WriteLog("Error :" & ex.Message & ControlChars.CrLf & ex.Source & ControlChars.CrLf & ex.StackTrace)
            End Try
            CLog.WriteLog("After license check")

            Try
                ' strPSVersion is preset so it holds a value before the probe runs. If either
                ' RunScript call or Integer.Parse throws, the version falls back to 1.0.0.0.
                strPSVersion = "None"
                strPSVersion = RunScript("$PSVersionTable").Trim()
                CLog.WriteLog("PSVersionTable : " & vbCrLf & strPSVersion)
                strPSMajor = RunScript("$PSVersionTable.PSVersion.Major").Trim()
                ' Only the major number is kept: a major of 5 gives version 5.0.0.0.
                GlobalVars.PSVersion = New System.Version(Integer.Parse(strPSMajor), 0, 0, 0)
            Catch ex As Exception
                CLog.WriteLog("PSVersionTable : None")
                GlobalVars.PSVersion = New System.Version("1.0.0.0")
                CLog.WriteLog("Error: " & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
            End Try

            'Get Shell folder
            Dim libFolder As String = Path.GetDirectoryName(Application.ExecutablePath)
            Dim showSplash As Boolean = True
            CLog.WriteLog("Getting Command Line Args")
            Dim args As String() = System.Environment.GetCommandLineArgs
            ' args(0) is the executable path, so the first user argument is args(1). Because of
            ' ToLower, "-FILE" or "-Font" also suppresses the splash screen.
            If args.Length > 1 Then
                'let us check if we have an argument for startup loading asking for font resolution or we want to open a file therefor we won't
                'show our splash screen.
                Select Case args(1).ToLower
                    Case "-font", "-file"
                        showSplash = False
                End Select
            End If
            If showSplash Then
                ' Refresh paints the splash immediately, since the rest of the constructor runs
                ' without pumping messages.
                splash.Show()
                splash.Refresh()
            End If

            CLog.WriteLog("Before Component Initialization")
            ' A failure in InitializeComponent is only logged. Later steps that touch controls
            ' then fail into their own Catch blocks instead of stopping construction.
            Try
                InitializeComponent()
            Catch ex As Exception
                CLog.WriteLog("Component Init Failure: " & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
            End Try

            Try
                Me.QuickClickLibrary.firstInstance = firstInstance
                Me.SystemExplorer.firstInstance = firstInstance


            Catch ex As Exception

                CLog.WriteLog("Component Init Failure: " & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)

            End Try
            CLog.WriteLog("After Component Initialization")

            Try
                ' The HostController is added to the VB Collection with no key.
                _initObjects.Add(New ClientObjects.HostController, Nothing)

            Catch ex As Exception
                CLog.WriteLog("Component Init Failure: " & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)

            End Try
            CLog.WriteLog("After hostcontroller initialization")

        End Sub


        ''' <summary>
        ''' Runs once per enable. Both focus timers are stopped first, then focus goes to the
        ''' control of the selected dock tab. The web, start-page and editor branches re-enable
        ''' TimerResetfocus for a follow-up, and nothing happens when newtab is the selected tab.
        ''' </summary>
        Private Sub TimerSetFocus_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerSetFocus.Tick
            TimerSetFocus.Enabled = False
            TimerResetfocus.Enabled = False

                'Timer is used to switch focus away from main form when active for the user to type in the active window with keyboard.
                If _
                    BarMainApp.SelectedDockContainerItem Is newtab Then

                ElseIf _
                    BarMainApp.SelectedDockContainerItem Is DockContainerItemConsole Then
                    If Not ct Is Nothing Then
                        ct.SetFocus(Me.Handle)
                    End If

                ElseIf _
                    BarMainApp.SelectedDockContainerItem Is DockContainerItemWeb Then
                    If Not DockContainerItemWeb Is Nothing Then
                        DockContainerItemWeb.Focus()
                        TimerResetfocus.Enabled = True
                    End If

                ElseIf _
                    BarMainApp.SelectedDockContainerItem Is DockContainerItemGettingStarted Then

                    If Not UserControlStartPage1 Is Nothing Then
                        UserControlStartPage1.Focus()
                        TimerResetfocus.Enabled = True
                    End If

                Else
                    ' Focus goes to _activeEdit only when the tab's first child is an editor and
                    ' the program is not both in the debug loop and taking console input. Any
                    ' exception, for example from a tab with no child controls, is swallowed.
                    Try
                        If Not _activeEdit Is Nothing Then
                            If TypeOf BarMainApp.SelectedDockContainerItem.Control.Controls(0) Is UserControlEditorBase Then
                                If Not (GlobalVars.enterDebugloop And GlobalVars.consoleInput) Then
                                    _activeEdit.Focus()
                                End If
                                TimerResetfocus.Enabled = True
                            End If
                        End If
                    Catch
                    End Try

            End If
        End Sub

        Private _lasttext As String = ""
        Private _oldleft As Integer = -32768
        Private _lasterr As Integer = -1
        Private _editorLaunchFile As String = ""
        Private _opacityConsole As Integer = 100

        Private Sub TimerRefreshSizeNativeApp_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerRefreshSizeNativeApp.Tick
            _updateRuns += 1
            Dim excess As Size = ct.GetExcessSpace()

            If excess.Height <> 0 Or excess.Width <> 0 Then
                Dim s As Size = UpdateSize()
                If s = _oldSize Then
                    TimerRefreshSizeNativeApp.Enabled = False
                Else
                    _oldSize = s
                End If
            End If
            TimerRefreshSizeNativeApp.Interval += 200
            If _updateRuns > 10 Then
                TimerRefreshSizeNativeApp.Enabled = False
            End If
        End Sub

        Private fc As Integer = 0
        Private _normalsize As New Rectangle
        Private _initObjects As New Collection
        ''' <summary>
        ''' Tick count for TimerRefreshSizeNativeApp. It rises on every tick, even when there is no
        ''' excess space.
        ''' </summary>
        Private _updateRuns As Integer = 0
        Private _toolbarVisible As Boolean = True
        Private _titleTemplate As String = "PowerShellPlus Professional Edition {0}"


        ''' <summary>
        ''' While the left mouse button is held, for example during a drag, the tick does nothing
        ''' and the timer stays on for the next tick. After release, the timer stops itself, calls
        ''' ct.AdjustBlank and sets each view button's Checked state from its pane's visibility.
        ''' </summary>
        Private Sub consolesizeTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles consolesizeTimer.Tick
            If      Control.MouseButtons <> Windows.Forms.MouseButtons.Left Then
                Try

                    consolesizeTimer.Enabled = False
                    ct.AdjustBlank()

                    ' TryCast gives Nothing when a pane's parent is not a PanelDockContainer. The
                    ' resulting NullReferenceException is caught below, and the buttons after that
                    ' one keep their old state.
                    ButtonItemSnippetsView.Checked = TryCast(Me.UserControlSnippets.Parent, PanelDockContainer).DockContainerItem.Visible
                    ButtonItemSourceControlView.Checked = TryCast(Me.UserControlFileSCC1.Parent, PanelDockContainer).DockContainerItem.Visible
                    ButtonItemFindResultsView.Checked = TryCast(Me.UserControlFindResults1.Parent, PanelDockContainer).DockContainerItem.Visible
                    ButtonItemRemotingView.Checked = TryCast(Me.UserControlRemote.Parent, PanelDockContainer).DockContainerItem.Visible
                    ButtonItemVariablesView.Checked = TryCast(Me.UserControlVar.Parent, PanelDockContainer).DockContainerItem.Visible
                    ButtonItemLibraryView.Checked = TryCast(Me.QuickClickLibrary.Parent, PanelDockContainer).DockContainerItem.Visible
                    ButtonItemConsole.Checked = UserSettingValues.GetUserSettingBoolean(UserSettingValues.settingprops.MConsoleState)
                    ButtonItemHistoryView.Checked = TryCast(Me.UserControlCommandHistory.Parent, PanelDockContainer).DockContainerItem.Visible
                    ButtonItemSystemExplorerView.Checked = TryCast(Me.SystemExplorer.Parent, PanelDockContainer).DockContainerItem.Visible
                    ButtonItemCallStackView.Checked = TryCast(Me.UserControlCallStack1.Parent, PanelDockContainer).DockContainerItem.Visible
                    ButtonItemBreakpointsView.Checked = TryCast(Me.UserControlBreakpoint1.Parent, PanelDockContainer).DockContainerItem.Visible
                    ButtonItemBookmarksView.Checked = TryCast(Me.UserControlBookmark1.Parent, PanelDockContainer).DockContainerItem.Visible

                    ' The console pane is toggled from the saved setting only when the current tab
                    ' is not the console tab itself.
                    If GlobalVars._CurrentTab.Name <> "DockContainerItemConsole" Then
                        ToggleBar(PanelConsoleM, UserSettingValues.GetUserSettingBoolean(UserSettingValues.settingprops.MConsoleState))
                    End If
                Catch ex As Exception
                    CLog.WriteLog("Error :" & ex.Message & ControlChars.CrLf & ex.Source & ControlChars.CrLf & ex.StackTrace)

                End Try

            End If
        End Sub

        ''' <summary>
        ''' Runs once per enable. ModifierKeys is compared for equality, so the screenshot is taken
        ''' only when Control alone is held; Control with Shift or Alt does not match.
        ''' </summary>
        Private Sub TimerPrintScreen_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerPrintScreen.Tick
            TimerPrintScreen.Enabled = False
            Dim ctrl As Boolean = (Control.ModifierKeys = Keys.Control)

            If ctrl Then
                _DoScreenShot()

            End If

        End Sub

        ''' <summary>
        ''' Acts only while the engine is in its input loop. A maximum working set below 30,000,000
        ''' bytes is raised to 40,000,000; otherwise the current value is written back unchanged.
        ''' Using disposes the Process object afterwards.
        ''' </summary>
        Private Sub TimerWS_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerWS.Tick
            If PSP.Components.PlusHost.main.EngineState = PSP.Components.PlusHost.main.EngineStateMode.InputLoop Then
                Try
                    Using p As Process = Process.GetCurrentProcess
                    If p.MaxWorkingSet.ToInt64 < 30000000 Then
                        '30 megabytes set max working set to 40
                        p.MaxWorkingSet = New IntPtr(40000000)
                    Else
                        p.MaxWorkingSet = p.MaxWorkingSet
                    End If
                    End Using

                Catch ex As Exception
                    CLog.WriteLog("Error :" & ex.Message & ControlChars.CrLf & ex.Source & ControlChars.CrLf & ex.StackTrace)
                End Try




            End If

        End Sub
        ''' <summary>
        ''' Runs once per enable. It saves the cursor position, writes spaces as long as loadmsg2
        ''' from column 0 of row 3, then restores the cursor, so that line is blanked without moving
        ''' the user's input position.
        ''' </summary>
        Private Sub TimerHostReady_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerHostReady.Tick
            TimerHostReady.Enabled = False
            With ConsoleHost.PSPlusHost.theConsoleHost
                Dim x As System.Management.Automation.Host.Coordinates = .uiP.RawUI.CursorPosition
                .uiP.RawUI.CursorPosition = New System.Management.Automation.Host.Coordinates(0, 3)
                .uiP.WriteLine(New String(" "c, loadmsg2.Length))
                .uiP.RawUI.CursorPosition = x
            End With

        End Sub

        ''' <summary>
        ''' Runs once per enable. It focuses the tree of the library's selected panel, then calls
        ''' ct.HideCursor.
        ''' </summary>
        Private Sub TimerFocusInlineEditor_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerFocusInlineEditor.Tick
            TimerFocusInlineEditor.Enabled = False
            Me.QuickClickLibrary.NavSelectedPanel().TreeView1.Focus()
            ct.HideCursor()

        End Sub

        Private Sub CtrlCTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CtrlCTimer.Tick
            CtrlCTimer.Enabled = False
            ct.CheckForSelection(False)
        End Sub

        ''' <summary>
        ''' While a script is executing, the timer is simply re-enabled to try again on the next
        ''' interval. Otherwise the timer stays off during the loop, and each dock item whose first
        ''' child is a modified editor is written to the backup folder with CRLF line endings.
        ''' </summary>
        Private Sub TimerAutoSave_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerAutoSave.Tick
            TimerAutoSave.Enabled = False
            If _
                PSP.Components.PlusHost.main._isExecuting Then
                TimerAutoSave.Enabled = True
                Exit Sub
            End If
            Dim out As String = PSP.FolderFactory.GetFolder(FolderFactory.FolderType.Backup)
            For Each item As BaseItem In BarMainApp.Items
                If TryCast(item, DockContainerItem).Control.Controls.Count > 0 AndAlso TypeOf (TryCast(item, DockContainerItem).Control.Controls(0)) Is UserControlEditorBase Then
                    Dim src As UserControlEditorBase
                    src = (CType(TryCast(item, DockContainerItem).Control.Controls(0), UserControlEditorBase))
                    If (src).SyntaxEditorMain.Document.Modified = True Then
                        Try
                            ' Editors whose text is empty or only whitespace are never backed up.
                            If src.SyntaxEditorMain.Text.Trim <> "" Then
                                ' TempName is set on the first backup and reused afterwards. A
                                ' saved file keeps its file name, so C:\s\a.ps1 maps to a.ps1
                                ' inside the backup folder. An unnamed tab gets "{" + new GUID +
                                ' "}" plus GetDocType, which gives each tab one stable backup
                                ' path.
                                If src.TempName = "" Then
                                    Dim fn As String = (src).SyntaxEditorMain.Document.Filename
                                    If fn = "" Then
                                        If src.TempName = "" Then
                                            src.TempName = "{" & System.Guid.NewGuid().ToString & "}" & src.GetDocType
                                        End If
                                        fn = src.TempName
                                    Else
                                        fn = Path.GetFileName(fn)
                                    End If

                                    src.TempName = Path.Combine(out, fn)
                                End If
                                ' A failed save is logged and the loop moves on to the next tab.
                                Try
                                    'writes out to backup save directory even un-named tabs
                                    src.SyntaxEditorMain.Document.SaveFile(src.TempName, src.Encoding, ActiproSoftware.SyntaxEditor.LineTerminator.CarriageReturnNewline)
                                Catch ex As Exception
                                    CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
                                End Try

                            End If
                        Catch ex As Exception
                            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
                        End Try
                    End If
                End If

            Next
            TimerAutoSave.Enabled = True
        End Sub

        ''' <summary>
        ''' These paths are field initializers, so they are resolved once from the settings and help
        ''' folders when the form is constructed, before the constructor body runs.
        ''' </summary>
        Public _designdata As String = System.IO.Path.Combine(PSP.FolderFactory.GetFolder(FolderFactory.FolderType.Settings), "layout.xml")
        Public _remotedatabasepath As String = System.IO.Path.Combine(PSP.FolderFactory.GetFolder(FolderFactory.FolderType.Settings), "remote.bin")
        Public _editordatabasepath As String = System.IO.Path.Combine(PSP.FolderFactory.GetFolder(FolderFactory.FolderType.Settings), "editorsetting.bin")
        Public PSPhelpfilePath As String = System.IO.Path.Combine(PSP.FolderFactory.GetFolder(FolderFactory.FolderType.Help), "psphelp.chm")
        Friend helpGettingStartedTitle As String = "Getting Started"
        Friend helpGettingStartedPage As String = "psp_intro.htm"
        Friend helpLearningCenterTitle As String = "PowerShellPlus Learning Center"
        Friend helpLearningCenterPage As String = "PSP/Get Started/WelcomePSP.htm"
        Public dictPSSnapIn As New System.Collections.Generic.Dictionary(Of String, Boolean)
        Public dictPSModule As New System.Collections.Generic.Dictionary(Of String, Boolean)
        Public _recentsfile As String = Path.Combine(FolderFactory.GetFolder(FolderFactory.FolderType.Settings), "recents.xml")
        Dim _lastopenedfile As String = Path.Combine(FolderFactory.GetFolder(FolderFactory.FolderType.Settings), "lastopened.xml")
        ''' <summary>
        ''' TimerSetFocus does nothing when this item is the selected tab.
        ''' </summary>
        Public WithEvents newtab As DockContainerItem = Nothing

        Dim newdocCount As Integer = 0
        Private massclose As Boolean = False
        ''' <summary>
        ''' Name of the mutex created in the constructor. Field initializers run before the
        ''' constructor body, so this name is set by the time New uses it.
        ''' </summary>
        Private strSystemMutex As String = "PSPLUSAPP"
        Private m_ColorSelected As Boolean = False
        Private m_ManagerStyle As DevComponents.DotNetBar.eStyle = DevComponents.DotNetBar.eStyle.Office2010Silver
        Private consoleMAutoHide As Boolean = False
        Private consoleMVisable As Boolean = True


    End Class
