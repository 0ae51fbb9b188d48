Imports System.Collections.ObjectModel
Imports System.IO
Imports System.Management.Automation
Imports System.Management.Automation.Host
Imports System.Management.Automation.Runspaces
Imports System.Threading
Imports PSP.RalleNix.PowerShell
Imports ConsoleView = PSP.ST.Components.ConsoleControl

Namespace Components.PlusHost.ConsoleHost
    ''' <summary>
    ''' The program's PowerShell host. Start runs the whole console session on the calling thread:
    ''' it opens the runspace, shows the prompt, reads each line from the console control, runs it
    ''' and writes the results back through the host UI. Requests of the PlusHost component
    ''' (main.pipeCmd) are served while the prompt waits for input.
    ''' </summary>
    Friend Class PSPlusHost
        Inherits PSHost
        Implements IHostSupportsInteractiveSession

        Private Shared ReadOnly _instance As New PSPlusHost

        Friend Shared ReadOnly Property theConsoleHost() As PSPlusHost
            Get
                Return _instance
            End Get
        End Property

        Friend Shared ReadOnly Property SingletonInstance() As PSPlusHost
            Get
                Return _instance
            End Get
        End Property

        Friend ReadOnly uiP As New PlusHostUserInterface(Me)
        Friend Runspace As Runspace
        Friend OutputFormat As Serialization.DataFormat = Serialization.DataFormat.Text
        Friend InputFormat As Serialization.DataFormat = Serialization.DataFormat.Text
        Friend IsStandardInputRedirected As Boolean = False
        Friend StandardInReader As TextReader = Nothing
        Friend OutputSerializer As PSSerialize
        Friend ErrorSerializer As PSSerialize
        Private _exec As PSPlusExec
        Private _exitCode As Integer
        Private _nestedExit As New Stack(Of Boolean)
        Private ReadOnly _id As Guid = Guid.NewGuid

        Public Event ePopRunspace()
        Public Event ePushRunspace()

        ''' <summary>
        ''' Set to end the session; the input loop stops at its next turn.
        ''' </summary>
        Friend Property ShouldEndSession As Boolean

        ''' <summary>
        ''' The runspaces the console left for remote sessions (Enter-PSSession), the last on top.
        ''' </summary>
        Private ReadOnly _pushed As New Stack(Of Runspace)

        ''' <summary>
        ''' True while the console is in a remote session.
        ''' </summary>
        Friend ReadOnly Property IsRunspacePushed() As Boolean Implements IHostSupportsInteractiveSession.IsRunspacePushed
            Get
                Return _pushed.Count > 0
            End Get
        End Property

        ''' <summary>
        ''' Enter-PSSession: the console's commands run in the remote runspace until it is popped.
        ''' </summary>
        Public Sub PushRunspace(ByVal remote As Runspace) Implements IHostSupportsInteractiveSession.PushRunspace
            _pushed.Push(Runspace)
            Runspace = remote
            RaiseEvent ePushRunspace()
        End Sub

        ''' <summary>
        ''' Exit-PSSession: back to the runspace the session was entered from.
        ''' </summary>
        Public Sub PopRunspace() Implements IHostSupportsInteractiveSession.PopRunspace
            If _pushed.Count = 0 Then Return
            Runspace = _pushed.Pop()
            RaiseEvent ePopRunspace()
        End Sub

        Private ReadOnly Property CurrentRunspace() As Runspace Implements IHostSupportsInteractiveSession.Runspace
            Get
                Return Runspace
            End Get
        End Property

        Private Sub New()
            OutputSerializer = New PSSerialize(Serialization.DataFormat.Text, "Output", New HostWriter(uiP, False))
            ErrorSerializer = New PSSerialize(Serialization.DataFormat.Text, "Error", New HostWriter(uiP, True))
        End Sub

#Region "PSHost"

        Public Overrides ReadOnly Property Name() As String
            Get
                Return "PowerShellPlus"
            End Get
        End Property

        Public Overrides ReadOnly Property Version() As Version
            Get
                Return Reflection.Assembly.GetExecutingAssembly.GetName.Version
            End Get
        End Property

        Public Overrides ReadOnly Property InstanceId() As Guid
            Get
                Return _id
            End Get
        End Property

        Public Overrides ReadOnly Property UI() As PSHostUserInterface
            Get
                Return uiP
            End Get
        End Property

        Public Overrides ReadOnly Property CurrentCulture() As Globalization.CultureInfo
            Get
                Return Thread.CurrentThread.CurrentCulture
            End Get
        End Property

        Public Overrides ReadOnly Property CurrentUICulture() As Globalization.CultureInfo
            Get
                Return Thread.CurrentThread.CurrentUICulture
            End Get
        End Property

        ''' <summary>
        ''' "exit" in the session: the session ends with that code.
        ''' </summary>
        Public Overrides Sub SetShouldExit(ByVal exitCode As Integer)
            _exitCode = exitCode
            ShouldEndSession = True
        End Sub

        ''' <summary>
        ''' A prompt inside the running command, until "exit" or ExitNestedPrompt.
        ''' </summary>
        Public Overrides Sub EnterNestedPrompt()
            _nestedExit.Push(False)
            main.nestLevel += 1
            Try
                InputLoop(New PSPlusExec(Me, True, False))
            Finally
                main.nestLevel -= 1
                _nestedExit.Pop()
            End Try
        End Sub

        Public Overrides Sub ExitNestedPrompt()
            If _nestedExit.Count > 0 Then
                _nestedExit.Pop()
                _nestedExit.Push(True)
            End If
        End Sub

        Public Overrides Sub NotifyBeginApplication()
            If main._hostControl IsNot Nothing Then main._hostControl.ApplicationStart(main._isExternallyBusy + 1)
            main._isExternallyBusy += 1
        End Sub

        Public Overrides Sub NotifyEndApplication()
            main._isExternallyBusy -= 1
            If main._hostControl IsNot Nothing Then main._hostControl.ApplicationEnd(main._isExternallyBusy)
        End Sub

#End Region

#Region "Transcript, progress, break"

        Private _transcript As StreamWriter

        Friend ReadOnly Property IsTranscribing() As Boolean
            Get
                Return _transcript IsNot Nothing
            End Get
        End Property

        Friend Sub StartTranscribing(ByVal path As String, ByVal append As Boolean)
            _transcript = New StreamWriter(path, append) With {.AutoFlush = True}
            uiP.WriteLine("Transcript started, output file is " & path)
        End Sub

        Friend Sub StopTranscribing()
            If _transcript Is Nothing Then Return
            _transcript.Close()
            _transcript = Nothing
            uiP.WriteLine("Transcript stopped.")
        End Sub

        ''' <summary>
        ''' Everything the console shows also goes to the transcript and the session log, if on.
        ''' </summary>
        Friend Sub Record(ByVal text As String)
            If _transcript IsNot Nothing Then _transcript.Write(text)
            If GlobalData.logfilename <> "" Then
                Try
                    File.AppendAllText(GlobalData.logfilename, text)
                Catch ex As IOException
                End Try
            End If
        End Sub

        ''' <summary>
        ''' Runs command between the console's own commands, through the PlusHost component.
        ''' </summary>
        Friend Function ExecInbetween(ByVal command As String) As Collection(Of PSObject)
            Return main._hostControl.Execute(command)
        End Function

        Friend Sub ResetProgress()
            uiP.ClearLastMsg()
        End Sub

        ''' <summary>
        ''' Ctrl+C in the console stops the running command, or drops the line being typed.
        ''' </summary>
        Friend Sub setBreakHandler()
            NativeAPI.Native.AllocConsole()
            AddHandler ConsoleView.Current.BreakPressed, AddressOf OnBreak
        End Sub

        Friend Sub removeBreakHandler()
            If ConsoleView.Current IsNot Nothing Then RemoveHandler ConsoleView.Current.BreakPressed, AddressOf OnBreak
        End Sub

        Private Sub OnBreak()
            If main.EngineState = main.EngineStateMode.Busy Then
                PSPlusExec.CancelCurrentExecutor()
            Else
                ConsoleView.Current.EnqueueKey(Keys.C, ChrW(3), ControlKeyStates.LeftCtrlPressed)
            End If
        End Sub

        ''' <summary>
        ''' Out of memory and stack overflow end the process; other exceptions are the caller's.
        ''' </summary>
        Friend Shared Sub CheckForSevereException(ByVal e As Exception)
            If TypeOf e Is OutOfMemoryException OrElse TypeOf e Is StackOverflowException OrElse TypeOf e Is AccessViolationException Then
                Environment.FailFast(e.Message, e)
            End If
        End Sub

#End Region

#Region "Session"

        ''' <summary>
        ''' Runs the console session until it ends and returns its exit code. The message is
        ''' shown first; initObjects are given to scripts as $psplus.
        ''' </summary>
        Friend Shared Function Start(ByVal config As RunspaceConfiguration, ByVal message As String, ByVal initObjects As Microsoft.VisualBasic.Collection) As Integer
            Return _instance.Run(config, message, initObjects)
        End Function

        Private Function Run(ByVal config As RunspaceConfiguration, ByVal message As String, ByVal initObjects As Microsoft.VisualBasic.Collection) As Integer
            NativeAPI.Native.AllocConsole()
            Console.SetOut(New HostWriter(uiP, False))
            main._threadID = Thread.CurrentThread.ManagedThreadId
            main.pHost = Me
            main.EngineState = main.EngineStateMode.Busy
            uiP.WriteLine(message)
            Runspace = RunspaceFactory.CreateRunspace(Me, config)
            Runspace.Open()
            If initObjects IsNot Nothing Then
                For Each o As Object In initObjects
                    If TypeOf o Is ClientObjects.HostController Then Runspace.SessionStateProxy.SetVariable("psplus", o)
                Next
            End If
            setBreakHandler()
            AddHandler Runspace.Debugger.DebuggerStop, AddressOf OnDebuggerStop
            AddHandler Runspace.Debugger.BreakpointUpdated, AddressOf OnBreakpointUpdated
            GlobalVars.breakpintDictionary = New Dictionary(Of String, Dictionary(Of Integer, LineBreakpoint))
            _exec = New PSPlusExec(Me, False, False)
            main.pMainExec = _exec
            main.currentexecutor = _exec
            If main._hostControl IsNot Nothing Then main._hostControl._onInit(_exec)
            GlobalVars._historyList = New Collection(Of PSObject)
            RestoreSession(_exec)
            ' Command line: -noprofile skips the profiles, -command runs its script in the console.
            If Not GlobalVars._noProfile Then RunProfiles(_exec)
            If GlobalVars._cmdscript <> "" Then RunLine(_exec, GlobalVars._cmdscript, True)
            ' Its listener waits on the UI thread until the engine has left Busy (the prompt), so
            ' it must not hold this thread.
            If main._hostControl IsNot Nothing Then ThreadPool.QueueUserWorkItem(Sub(state) main._hostControl.hasInitialized())
            _nestedExit.Push(False)
            main.nestLevel = 1
            InputLoop(_exec)
            removeBreakHandler()
            If _pushed.Count > 0 Then Runspace = _pushed.Last()
            Runspace.Close()
            Return _exitCode
        End Function

        ''' <summary>
        ''' Brings back what the last session kept: the history saved to history.csv (Export-Csv's
        ''' HistoryInfo layout) when SaveHistory is on, and the snap-ins and modules the Snap-ins and
        ''' Modules dialogs persisted (SnapinList, ModuleList: names between "|SIP|"). Runs before
        ''' any line that rewrites history.csv; a failing import shows its error in the console.
        ''' </summary>
        Friend Sub RestoreSession(ByVal exec As PSPlusExec)
            If UserSettingValues.GetUserSettingBoolean(UserSettingValues.settingprops.SaveHistory) AndAlso File.Exists(GlobalVars.historyfile) Then
                Invoke(exec, "Import-Csv '" & GlobalVars.historyfile.Replace("'", "''") & "' | Add-History", PSPlusExec.ExecutionOptions.None, Nothing)
                GlobalVars._historyList = Invoke(exec, "Get-History", PSPlusExec.ExecutionOptions.None, Nothing)
            End If
            Dim lists As UserSettingValues.settingprops() = {UserSettingValues.settingprops.SnapinList, UserSettingValues.settingprops.ModuleList}
            Dim persisted As UserSettingValues.settingprops() = {UserSettingValues.settingprops.PersistedSnapins, UserSettingValues.settingprops.PersistedModules}
            Dim commands As String() = {"Add-PSSnapin", "Import-Module"}
            For i As Integer = 0 To 1
                If Not UserSettingValues.GetUserSettingBoolean(persisted(i)) Then Continue For
                For Each name As String In UserSettingValues.GetUserSettingString(lists(i)).Split(New String() {"|SIP|"}, StringSplitOptions.RemoveEmptyEntries)
                    Dim ex As Exception = Nothing
                    Invoke(exec, commands(i) & " '" & name.Replace("'", "''") & "'", PSPlusExec.ExecutionOptions.AddOutputter, ex)
                    If ex IsNot Nothing Then ReportException(ex)
                Next
            Next
        End Sub

        ''' <summary>
        ''' Reports the five profiles ($profile's four paths and the program's own profile.ps1 in
        ''' its Profile folder, ids 1-5) and runs each existing one that is not skipped in the
        ''' settings and that no listener of PlusHost.onProfileAdded cancels.
        ''' </summary>
        Private Sub RunProfiles(ByVal exec As PSPlusExec)
            ' All users' profiles are in $PSHOME, the current user's in Documents\WindowsPowerShell.
            Dim shellHome As String = InvokeAsString(exec, "$PSHOME")
            Dim user As String = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), "WindowsPowerShell")
            Dim dirs As String() = {shellHome, shellHome, user, user}
            Dim files As String() = {"profile.ps1", "Microsoft.PowerShell_profile.ps1", "profile.ps1", "Microsoft.PowerShell_profile.ps1"}
            For i As Integer = 0 To 4
                Dim path As String = If(i < 4, IO.Path.Combine(dirs(i), files(i)), IO.Path.Combine(cGetFolder.GetAppFolder(PermissionCheck.PermissionChecker.FolderType.Profile), "profile.ps1"))
                If String.IsNullOrEmpty(path) Then Continue For
                Dim cancel As Boolean = UserSettingValues.GetUserSettingBoolean(CType(UserSettingValues.settingprops.SkipProfile1 + i, UserSettingValues.settingprops))
                If main._hostControl IsNot Nothing Then main._hostControl.AddProfile(path, i + 1, cancel)
                If Not cancel AndAlso File.Exists(path) Then RunLine(exec, ". '" & path.Replace("'", "''") & "'", False)
            Next
        End Sub

        ''' <summary>
        ''' Prompt, read, run, until the session or this nested prompt ends.
        ''' </summary>
        Private Sub InputLoop(ByVal exec As PSPlusExec)
            Dim pending As String = Nothing
            While Not ShouldEndSession AndAlso Not _nestedExit.Peek
                main._continuePrompt = (pending IsNot Nothing)
                Dim line As String = uiP.ReadCommandLine(exec, If(pending Is Nothing, GetPrompt(exec), ">> "))
                If line Is Nothing OrElse main._cancelparseincomplete Then
                    pending = Nothing
                    main._cancelparseincomplete = False
                    Continue While
                End If
                ' In a continuation an empty line ends the statement.
                Dim final As Boolean = (pending IsNot Nothing AndAlso line = "")
                If pending IsNot Nothing Then line = pending & vbLf & line
                pending = Nothing
                If line.Trim = "" Then Continue While
                If Not RunLine(exec, line, True, final) Then pending = line
            End While
            main._continuePrompt = False
        End Sub

        Private Function GetPrompt(ByVal exec As PSPlusExec) As String
            Dim p As String = InvokeAsString(exec, "prompt")
            If String.IsNullOrEmpty(p) Then p = "PS> "
            ' In a remote session the prompt names the computer, as PowerShell's hosts show it.
            If IsRunspacePushed Then p = "[" & Runspace.ConnectionInfo.ComputerName & "]: " & p
            Return p
        End Function

        ''' <summary>
        ''' Runs command in the session as PSPlusExec.ExecuteCommand does, without its look at the
        ''' main window, so the host also runs without one.
        ''' </summary>
        Friend Shared Function Invoke(ByVal exec As PSPlusExec, ByVal command As String, ByVal options As PSPlusExec.ExecutionOptions, ByRef ex As Exception) As Collection(Of PSObject)
            ' In a remote session a bare "exit" leaves the session, as ExecuteCommand has it.
            If _instance.IsRunspacePushed AndAlso command.ToLower() = "exit" Then command = "exit-pssession"
            Using p As Pipeline = exec.CreatePipeline(command, (options And PSPlusExec.ExecutionOptions.AddToHistory) <> 0)
                Return exec.ExecuteCommandHelper(p, ex, options)
            End Using
        End Function

        ''' <summary>
        ''' The first output object as text, or Nothing.
        ''' </summary>
        Friend Shared Function InvokeAsString(ByVal exec As PSPlusExec, ByVal command As String) As String
            Dim ex As Exception = Nothing
            Dim r As Collection(Of PSObject) = Invoke(exec, command, PSPlusExec.ExecutionOptions.None, ex)
            If r Is Nothing OrElse r.Count = 0 OrElse r(0) Is Nothing Then Return Nothing
            Return r(0).BaseObject.ToString
        End Function

        ''' <summary>
        ''' Runs a line typed at the prompt, formatting its output to the console. Returns False
        ''' when the line is an unfinished statement that needs more lines.
        ''' </summary>
        Friend Function RunLine(ByVal exec As PSPlusExec, ByVal line As String, ByVal addToHistory As Boolean, Optional ByVal final As Boolean = True) As Boolean
            Dim ex As Exception = Nothing
            main.EngineState = main.EngineStateMode.Busy
            main._isExecuting = True
            main._lastInput = line
            ' A line typed at a breakpoint's prompt runs inside the stopped run: no run starts or ends.
            Dim atBreak As Boolean = (main.debugState = main.Enumdebugstate.suspended)
            If main._hostControl IsNot Nothing Then
                If Not atBreak Then main._hostControl.ExecutionStart()
                main._hostControl.ExecutionStart2(exec, line)
                main._hostControl.LogCmd(line)
            End If
            Invoke(exec, line, PSPlusExec.ExecutionOptions.AddOutputter Or If(addToHistory, PSPlusExec.ExecutionOptions.AddToHistory, PSPlusExec.ExecutionOptions.None), ex)
            ' The history panel reads the session's history from this cache.
            If addToHistory Then GlobalVars._historyList = Invoke(exec, "Get-History", PSPlusExec.ExecutionOptions.None, Nothing)
            main._isExecuting = False
            ' The run is over: no debugger is active any more.
            If main.debugState = main.Enumdebugstate.active Then main.debugState = main.Enumdebugstate.inactive
            If TypeOf ex Is IncompleteParseException AndAlso Not final Then Return False
            If ex IsNot Nothing AndAlso Not TypeOf ex Is PipelineStoppedException Then ReportException(ex)
            If main._hostControl IsNot Nothing AndAlso Not atBreak Then main._hostControl.ExecutionEnd(exec)
            Return True
        End Function

        Friend Sub ReportException(ByVal ex As Exception)
            Dim icer As IContainsErrorRecord = TryCast(ex, IContainsErrorRecord)
            If icer IsNot Nothing AndAlso icer.ErrorRecord IsNot Nothing Then
                uiP.WriteErrorLine(icer.ErrorRecord.ToString)
            Else
                uiP.WriteErrorLine(ex.Message)
            End If
        End Sub

        ''' <summary>
        ''' A breakpoint or step: the position is shown, the editor marks the line and enables its
        ''' step buttons, the call stack window is filled, and a nested prompt takes the debugger
        ''' commands (c, s, v, o, q); "exit" (sent by the editor's Continue/Step buttons) resumes with
        ''' GlobalVars.PSBreakPointAction, or stops when debugShouldExit is set. Any other line runs
        ''' in the stopped script's scope.
        ''' </summary>
        Private Sub OnDebuggerStop(ByVal sender As Object, ByVal e As DebuggerStopEventArgs)
            Dim old As main.Enumdebugstate = main.debugState
            main.debugState = main.Enumdebugstate.suspended
            If e.InvocationInfo IsNot Nothing Then uiP.WriteLine(ConsoleColor.Yellow, uiP.RawUI.BackgroundColor, e.InvocationInfo.PositionMessage)
            Dim exec As New PSPlusExec(Me, True, False)
            ' The temporary breakpoint of the editor's "Run to here" has served once it is reached.
            If GlobalVars._cursorid > -1 AndAlso e.Breakpoints.Any(Function(b) b.Id = GlobalVars._cursorid) Then
                Invoke(exec, "Remove-PSBreakpoint -Id " & GlobalVars._cursorid, PSPlusExec.ExecutionOptions.None, Nothing)
                GlobalVars._cursorid = -1
            End If
            ShowStop(e.InvocationInfo, Invoke(exec, "Get-PSCallStack", PSPlusExec.ExecutionOptions.None, Nothing))
            e.ResumeAction = DebuggerResumeAction.Continue
            main.nestLevel += 1
            While Not ShouldEndSession
                If main.debugShouldExit Then
                    e.ResumeAction = DebuggerResumeAction.Stop
                    Exit While
                End If
                Dim line As String = uiP.ReadCommandLine(exec, GetPrompt(exec))
                If line Is Nothing Then Continue While
                Select Case line.Trim.ToLower
                    Case "c", "continue" : e.ResumeAction = DebuggerResumeAction.Continue
                    Case "s", "stepinto" : e.ResumeAction = DebuggerResumeAction.StepInto
                    Case "v", "stepover" : e.ResumeAction = DebuggerResumeAction.StepOver
                    Case "o", "stepout" : e.ResumeAction = DebuggerResumeAction.StepOut
                    Case "q", "quit" : e.ResumeAction = DebuggerResumeAction.Stop
                    Case "exit"
                        main._isExit = False
                        e.ResumeAction = If(main.debugShouldExit, DebuggerResumeAction.Stop, GlobalVars.PSBreakPointAction)
                    Case "" : Continue While
                    Case Else
                        RunLine(exec, line, False)
                        Continue While
                End Select
                Exit While
            End While
            main.nestLevel -= 1
            main.debugState = old
            main.EngineState = main.EngineStateMode.Busy
        End Sub

        ''' <summary>
        ''' On the UI thread: marks the stopped line in its editor (or the debugged one), enables
        ''' the step buttons and fills the call stack window.
        ''' </summary>
        Private Sub ShowStop(ByVal inv As InvocationInfo, ByVal callstack As Collection(Of PSObject))
            Dim app As PSPlusApp = GlobalVars._mainapp
            If app Is Nothing OrElse inv Is Nothing Then Return
            app.BeginInvoke(New MethodInvoker(Sub()
                                                  Dim ed As PSEditorControl = If(String.IsNullOrEmpty(inv.ScriptName), Nothing, app.GetEditorForPath(inv.ScriptName))
                                                  If ed Is Nothing Then ed = main.debugControl
                                                  If ed IsNot Nothing AndAlso inv.ScriptLineNumber > 0 AndAlso inv.ScriptLineNumber <= ed.SyntaxEditorMain.Document.Lines.Count Then
                                                      If ed.SyntaxEditorMain.Document.SpanIndicatorLayers("Current statement") IsNot Nothing Then ed.SyntaxEditorMain.Document.SpanIndicatorLayers("Current statement").Clear()
                                                      ed.AddSpanIndicator("Current statement", 300, New CustomSpanIndicator, ed.SyntaxEditorMain.Document.Lines(inv.ScriptLineNumber - 1).TextRange)
                                                      main.lastHighlightedLine = inv.ScriptLineNumber - 1
                                                      ed.PRV_ButtonState_Suspend()
                                                  End If
                                                  If callstack IsNot Nothing Then app.UserControlCallStack1.RefreshInfo(callstack)
                                              End Sub))
        End Sub

        ''' <summary>
        ''' A breakpoint set, removed, enabled or disabled: GlobalVars.breakpintDictionary (script,
        ''' id) follows line breakpoints, the breakpoints window gets the update and the script's
        ''' editor shows its marks again. Runs on the UI thread, which reads the dictionary.
        ''' </summary>
        Private Sub OnBreakpointUpdated(ByVal sender As Object, ByVal e As BreakpointUpdatedEventArgs)
            Dim app As PSPlusApp = GlobalVars._mainapp
            If app Is Nothing Then
                UpdateBreakpointDictionary(e)
                Return
            End If
            app.BeginInvoke(New MethodInvoker(Sub()
                                                  UpdateBreakpointDictionary(e)
                                                  app.UserControlBreakpoint1.RefreshInfo(e)
                                                  Dim bp As LineBreakpoint = TryCast(e.Breakpoint, LineBreakpoint)
                                                  Dim ed As PSEditorControl = If(bp Is Nothing OrElse String.IsNullOrEmpty(bp.Script), Nothing, app.GetEditorForPath(bp.Script))
                                                  If ed Is Nothing Then Return
                                                  For Each layer As String In New String() {"Breakpoint", "Code snippets"}
                                                      If ed.SyntaxEditorMain.Document.SpanIndicatorLayers(layer) IsNot Nothing Then ed.SyntaxEditorMain.Document.SpanIndicatorLayers(layer).Clear()
                                                  Next
                                                  ed.SyncBreakpointInEditor()
                                              End Sub))
        End Sub

        Private Shared Sub UpdateBreakpointDictionary(ByVal e As BreakpointUpdatedEventArgs)
            Dim bp As LineBreakpoint = TryCast(e.Breakpoint, LineBreakpoint)
            If bp Is Nothing OrElse String.IsNullOrEmpty(bp.Script) Then Return
            If Not GlobalVars.breakpintDictionary.ContainsKey(bp.Script) Then GlobalVars.breakpintDictionary.Add(bp.Script, New Dictionary(Of Integer, LineBreakpoint))
            If e.UpdateType = BreakpointUpdateType.Removed Then
                GlobalVars.breakpintDictionary(bp.Script).Remove(bp.Id)
            Else
                GlobalVars.breakpintDictionary(bp.Script)(bp.Id) = bp
            End If
        End Sub

        ''' <summary>
        ''' Serves a request of the PlusHost component (main.pipeCmd) and signals manualEvent when
        ''' done. lineBefore and lineAfter are the prompt's input around the caret.
        ''' </summary>
        Friend Sub ServeRequest(ByVal exec As PSPlusExec, ByVal lineBefore As String, ByVal lineAfter As String)
            Dim cmd As String = main.pipeCmd
            main.pipeCmd = ""
            Dim state As main.EngineStateMode = main.EngineState
            main.EngineState = main.EngineStateMode.Busy
            Try
                Select Case cmd
                    Case "__getline"
                        main.pipeCmdLine1 = lineBefore
                        main.pipeCmdLine2 = lineAfter
                    Case "__matchset"
                        main.advancedResult = Nothing
                        Components.CodeExpansion.CodeExpansion.DoTabExpansion(main.pipeLastWord, main.pipeData, main._remainingSentence, exec, main.advancedResult, main.advancedResultFuncDef, False)
                    Case "__init"
                        MultiLoop(exec)
                        Return
                    Case Else
                        RunRequest(exec, cmd)
                End Select
            Catch ex As Exception
                CheckForSevereException(ex)
                CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
            Finally
                main.EngineState = state
                GlobalVars.manualEvent.Set()
            End Try
        End Sub

        ''' <summary>
        ''' Runs code as main.pipeFlags says: publicly (with or without echo, output to the
        ''' console), hidden (objects to main.pipeResult), or as a string (to main.pipeData).
        ''' </summary>
        Private Sub RunRequest(ByVal exec As PSPlusExec, ByVal code As String)
            Dim ex As Exception = Nothing
            Select Case main.pipeFlags
                Case main.EnumPipeFlags.ExecPublicly, main.EnumPipeFlags.ExecPubliclyWithoutEcho
                    If main.pipeFlags = main.EnumPipeFlags.ExecPublicly Then uiP.WriteLine(code)
                    RunLine(exec, code, main.pipeFlags = main.EnumPipeFlags.ExecPublicly)
                Case main.EnumPipeFlags.ExecAsString
                    main.pipeData = InvokeAsString(exec, code)
                Case Else
                    Dim silent As Boolean = (main.pipeFlags = main.EnumPipeFlags.ExecHiddenEvent)
                    If silent AndAlso main._hostControl IsNot Nothing Then main._hostControl.ExecutionStartSilentEvent(exec)
                    Dim p As Pipeline = exec.CreatePipeline(code, False)
                    If main.pipeInputObject IsNot Nothing Then p.Input.Write(main.pipeInputObject)
                    main.pipeResult = exec.ExecuteCommandHelper(p, ex, PSPlusExec.ExecutionOptions.None)
                    main.pipeInputObject = Nothing
                    If silent AndAlso main._hostControl IsNot Nothing Then main._hostControl.ExecutionEndSilentEvent(exec)
            End Select
        End Sub

        ''' <summary>
        ''' Holds the engine for a series of requests (PlusHost.AcquireHost): each
        ''' ReleaseExecutor serves main.pipeCmd, until ReleaseHost clears main.pipeMulti, or until
        ''' a key is typed in the console: the user is back at the prompt, which takes it.
        ''' </summary>
        Private Sub MultiLoop(ByVal exec As PSPlusExec)
            main.EngineState = main.EngineStateMode.MultiLoop
            GlobalVars.manualEvent.Set()
            Do
                Dim typed As Boolean = False
                Do Until GlobalVars.editorEvent.WaitOne(100)
                    typed = ConsoleView.Current.KeyAvailable
                    If typed Then Exit Do
                Loop
                GlobalVars.editorEvent.Reset()
                If typed OrElse Not main.pipeMulti OrElse main.pipeCmd = "" Then Exit Do
                ServeRequest(exec, "", "")
                SyncLock main.pulseobject
                    Monitor.PulseAll(main.pulseobject)
                End SyncLock
            Loop
            main.EngineState = main.EngineStateMode.InputLoop
            GlobalVars.manualEvent.Set()
        End Sub

#End Region

        ''' <summary>
        ''' Text written to it goes to the console through the host UI (errors in the error
        ''' colours); Console.Out is one of these during the session.
        ''' </summary>
        Private Class HostWriter
            Inherits TextWriter
            Private _ui As PlusHostUserInterface
            Private _isError As Boolean
            Public Sub New(ByVal ui As PlusHostUserInterface, ByVal isError As Boolean)
                _ui = ui
                _isError = isError
            End Sub
            Public Overrides ReadOnly Property Encoding() As System.Text.Encoding
                Get
                    Return System.Text.Encoding.Unicode
                End Get
            End Property
            Public Overrides Sub Write(ByVal value As Char)
                Write(value.ToString)
            End Sub
            Public Overrides Sub Write(ByVal value As String)
                If _isError Then
                    _ui.Write(ConsoleColor.Red, _ui.RawUI.BackgroundColor, value)
                Else
                    _ui.Write(value)
                End If
            End Sub
        End Class

    End Class
End Namespace
