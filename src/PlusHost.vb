' Connects an editor UI to a PowerShell host that runs on a background worker inside this
' process's console. Each editor request, such as running code, building completions or reading
' the current line, is written into shared fields on main (pipeCmd, pipeData, pipeFlags and
' related). The host is then woken by injecting keystrokes into the console when it sits at the
' prompt, or by setting editorEvent when it is in MultiLoop, and the caller waits on
' GlobalVars.manualEvent before reading the result fields. Requests are serialised on _locker and
' checked against EngineState first; a Busy host is answered with an ExecutionStatus HostBusy
' event. Two WMI watchers track native child processes as a stack so they can be reported, killed
' on exit or popped when they end.
Imports System.Management.Automation
Imports MRG.Controls.UI
Imports DevComponents.DotNetBar.Controls
Imports DevComponents.DotNetBar
Imports System.Management
Imports PSP.NativeAPI
Imports System.Runtime.InteropServices
Imports PSP.RalleNix
Imports System.IO
Imports PSP.RalleNix.PowerShell.PlusHostUserInterface
Imports System.IO.Compression
Imports ICSharpCode.SharpZipLib.Zip
Imports System.ComponentModel
Imports PSP.ExceptionHandling
Imports PSP.RalleNix.PowerShell
Imports System.Drawing.Design
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Text
Imports System.Threading
Imports System.Globalization
Imports PSP.RalleNix.PowerShell.Threading
Imports System.Collections.ObjectModel


''' <summary>
''' Component placed on the owning form; its properties read and write shared fields of
''' PSP.Components.PlusHost.main rather than instance fields, so engine state lives there and not in
''' this object.
''' </summary>
Friend Class PlusHost
    Inherits System.ComponentModel.Component

#Region " Component Designer generated code "

    Public Sub New(ByVal container As System.ComponentModel.IContainer)
        ' Chains to the parameterless constructor first, so the worker and both watchers already
        ' exist before the component is registered with the container.
        MyClass.New()

        'Required for Windows.Forms Class Composition Designer support
        If (container IsNot Nothing) Then
            container.Add(Me)
        End If

    End Sub

    Public Sub New()
        MyBase.New()

        'This call is required by the Component Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        ' Mono's ManagementEventWatcher finalizer throws NotImplementedException and ends the process.
        GC.SuppressFinalize(WMI_watcher) : GC.SuppressFinalize(WMI_watcher_End)

    End Sub

    'Component overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally makes sure the base Dispose still runs if disposing the child container
        ' throws; the base Dispose also raises Disposed, which PlusHost_Disposed handles.
        Try
            If disposing Then
                If components IsNot Nothing Then
                    components.Dispose()
                End If
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Component Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Component Designer
    'It can be modified using the Component Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.WorkerThread1 = New PSP.RalleNix.PowerShell.Threading.ExtendedBackgroundWorker
    End Sub

#End Region
    ''' <summary>
    ''' Runs the whole PowerShell host: DoWork blocks for the host's lifetime and RunWorkerCompleted
    ''' marks the host as stopped.
    ''' </summary>
    Friend WithEvents WorkerThread1 As PSP.RalleNix.PowerShell.Threading.ExtendedBackgroundWorker

    Friend Sub LoadTextinEditor(ByVal code As String)
        ' Depends on Init having stored _parent before this is called.
        _parent.LoadTextInEditor(code)
    End Sub


    Friend Sub LoadDefaultDoc(ByVal path As String, ByVal asContent As Boolean, ByVal theTitle As String)
        _parent.LoadDefaultDoc(path, asContent, theTitle)
    End Sub

    ''' <summary>
    ''' Write-only; Init also overwrites _initObjects, and DoWork passes whichever value is current
    ''' at that moment to PSPlusHost.Start.
    ''' </summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    WriteOnly Property InitialObjects() As Microsoft.VisualBasic.Collection
        Set(ByVal value As Microsoft.VisualBasic.Collection)
            _initObjects = value
        End Set
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Property isExecuting() As Boolean
        Get
            Return PSP.Components.PlusHost.main._isExecuting
        End Get
        Set(ByVal value As Boolean)
            PSP.Components.PlusHost.main._isExecuting = value
        End Set
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Property onDemandDebug() As Boolean
        Get
            Return PSP.Components.PlusHost.main.isOnDemandDebug
        End Get
        Set(ByVal value As Boolean)
            PSP.Components.PlusHost.main.isOnDemandDebug = value
        End Set
    End Property

    ''' <summary>
    ''' EngineState values: Busy while the runspace runs, InputLoop while it waits at the prompt.
    ''' </summary>
    Friend Enum HostEngineState
        ''' <summary>
        ''' Mirrors main's mode values, so callers can compare the Integer EngineState property
        ''' against these names without referring to main directly.
        ''' </summary>
        RunDirtyRunspace = PSP.Components.PlusHost.main.EngineStateMode.Busy
        WaitPrompt = PSP.Components.PlusHost.main.EngineStateMode.InputLoop
    End Enum
    ''' <summary>
    ''' Returned as Integer; compare it with HostEngineState values.
    ''' </summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    ReadOnly Property EngineState() As Integer
        Get
            Return CInt(PSP.Components.PlusHost.main.EngineState)
        End Get
    End Property
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    ReadOnly Property DebugState() As Integer
        Get
            Return CInt(PSP.Components.PlusHost.main.debugState)
        End Get
    End Property


    ''' <summary>
    ''' True while the console is showing a continuation prompt for incomplete input; ExitSession
    ''' reads the same flag to cancel that prompt.
    ''' </summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    ReadOnly Property isParseIncomplete() As Boolean
        Get
            Return PSP.Components.PlusHost.main._continuePrompt
        End Get
    End Property

    ''' <summary>
    ''' Objects handed to the host at start-up through PSPlusHost.Start in DoWork.
    ''' </summary>
    Private _initObjects As Microsoft.VisualBasic.Collection

#Region " eventhandlers "

    Event onAdjustSize()
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> Sub AdjustSize()
        RaiseEvent onAdjustSize()
    End Sub


    ''' <summary>
    ''' The exit flag is set before the Escape key is sent, so it is already visible when the key
    ''' arrives.
    ''' </summary>
    Sub ExitHard()
        PSP.Components.PlusHost.main.debugShouldExit = True
        SendEsc()
    End Sub

    ''' <summary>
    ''' Picks an exit strategy from the debugger state: suspended, active, or normal (no debugging),
    ''' in that order.
    ''' </summary>
    Sub ExitSession()
        ' Suspended debugger: mark the session as exiting and press Escape; inside a nested prompt
        ' (NestLevel above 1) the word exit is also typed to leave it.
        If PSP.Components.PlusHost.main.debugState = PSP.Components.PlusHost.main.Enumdebugstate.suspended Then
            PSP.Components.PlusHost.main._isExit = True
            SendEsc()
            If Me.NestLevel > 1 Then
                Me.SendText("exit" & vbCrLf)
            End If
        ElseIf PSP.Components.PlusHost.main.debugState = PSP.Components.PlusHost.main.Enumdebugstate.active Then
            ' Active debugger: Escape first, and exit is typed only when the engine is back at its
            ' prompt.
            SendEsc()
            If PSP.Components.PlusHost.main.EngineState = PSP.Components.PlusHost.main.EngineStateMode.InputLoop Then
                PSP.Components.PlusHost.main._isExit = True
                Me.SendText("exit" & vbCrLf)
            End If

            ' Pumps messages briefly so the host can react; if the debugger is still active and an
            ' exit was requested, it falls back to Ctrl+C.
            System.Threading.Thread.Sleep(10)
            Application.DoEvents()
            If PSP.Components.PlusHost.main.debugState = PSP.Components.PlusHost.main.Enumdebugstate.active Then
                If PSP.Components.PlusHost.main.debugShouldExit Then
                    System.Threading.Thread.Sleep(30)
                    Application.DoEvents()
                    Me.CtrlC()
                End If
            End If
        Else  'normal mode
            ' Normal mode with no tracked native child: clears a pending continuation prompt, then
            ' interrupts the prompt or the running command.
            If Me.ExternalAppCount = 0 Then
                If PSP.Components.PlusHost.main._continuePrompt Then
                    ' The cancel flag is set before the carriage return is typed, so the host can
                    ' tell this Enter apart from user input.
                    PSP.Components.PlusHost.main._cancelparseincomplete = True
                    PSP.NativeAPI.Native.SendText(vbCr)
                End If
                ' At the prompt, the exit flag plus Escape and Ctrl+C are used; while a command
                ' runs, only Ctrl+C is sent, followed by a short message pump.
                If PSP.Components.PlusHost.main.EngineState = PSP.Components.PlusHost.main.EngineStateMode.InputLoop Then
                    PSP.Components.PlusHost.main.debugShouldExit = True
                    Me.SendEsc()
                    Me.CtrlC()
                Else
                    Me.CtrlC()
                    System.Threading.Thread.Sleep(30)
                    Application.DoEvents()
                End If
            Else
                ' With native children running, the newest one is killed instead of signalling
                ' PowerShell; the blank line separates the kill messages from console output.
                Console.WriteLine("")
                KillCurrentExternalApp()
            End If

        End If
    End Sub

    Sub SendEsc()

        ' Posts the Escape key as a window message straight to the console window handle, instead
        ' of writing it into the input buffer.
        PSP.NativeAPI.Native.SendMessage(PSP.NativeAPI.Native.GetConsoleWindow, 256, New IntPtr(Keys.Escape), New IntPtr(1))
    End Sub


    ''' <summary>
    ''' Maps 0 to inactive, 1 to active and 2 to suspended; any other value leaves debugState
    ''' unchanged.
    ''' </summary>
    Sub SetDebugState(ByVal state As Integer)
        Select Case state
            Case 1
                PSP.Components.PlusHost.main.debugState = PSP.Components.PlusHost.main.Enumdebugstate.active
            Case 0
                PSP.Components.PlusHost.main.debugState = PSP.Components.PlusHost.main.Enumdebugstate.inactive
            Case 2
                PSP.Components.PlusHost.main.debugState = PSP.Components.PlusHost.main.Enumdebugstate.suspended
        End Select
    End Sub

    Sub SetDebugControl(ByVal control As Object)
        ' CType throws InvalidCastException for any object that is not a PSEditorControl; Nothing
        ' is accepted and clears the debug control.
        PSP.Components.PlusHost.main.debugControl = CType(control, PSEditorControl)
    End Sub

    ''' <summary>
    ''' Exposes the same dictionary instance that GetAutoReplace returns, so replacing it here
    ''' changes what GetAutoReplace hands out.
    ''' </summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Public Property AutoReplaceDictionary() As Dictionary(Of String, String)
        Get
            Return _autoReplaceDict
        End Get
        Set(ByVal value As Dictionary(Of String, String))
            _autoReplaceDict = value
        End Set
    End Property
    Private _autoReplaceDict As New Dictionary(Of String, String)


    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
    Property ContextMenuImageList() As ImageList
        Get
            Return _contextIntellisense
        End Get
        Set(ByVal value As ImageList)
            _contextIntellisense = value
        End Set
    End Property

    Private _contextIntellisense As ImageList


#End Region

    ''' <summary>
    ''' Returns the stored collection itself, not a copy; it is Nothing until _alias is assigned.
    ''' </summary>
    Public ReadOnly Property GetAlias() As Collection(Of PSObject)
        Get
            Return _alias
        End Get
    End Property
    Public ReadOnly Property GetCmdlet() As Collection(Of PSObject)
        Get
            Return _cmdlet
        End Get
    End Property

    Friend _alias As Collection(Of PSObject)
    Friend _cmdlet As Collection(Of PSObject)
    Friend _function As Collection(Of PSObject)

    ''' <summary>
    ''' Watches for creation of processes whose parent is the currently tracked process; the query
    ''' is rewritten every time the tracked process changes.
    ''' </summary>
    Private WithEvents WMI_watcher As New System.Management.ManagementEventWatcher
    ''' <summary>
    ''' Watches for the deletion of the newest tracked process only.
    ''' </summary>
    Private WithEvents WMI_watcher_End As New System.Management.ManagementEventWatcher
    ''' <summary>
    ''' Remembers that AcquireHost turned the MOW menu off, so ReleaseHost can turn it back on.
    ''' </summary>
    Private _mowtemp As Boolean
    ''' <summary>
    ''' True between ApplicationStart and ApplicationEnd; ApplicationEnd only stops watchers and
    ''' clears the stack when this is set.
    ''' </summary>
    Private _watcherStarted As Boolean = False
#Region "Events"

    ''' <summary>
    ''' Reason passed with ExecutionStatus: HostBusy when a request is rejected, ExecutionFailed
    ''' when WaitForHost gives up.
    ''' </summary>
    Public Enum _ExecutionError
        HostBusy = 0
        ExecutionFailed = 1
    End Enum

    ''' <summary>
    ''' ByRef parameters let the handler fill in the font face and size; GetFontInformation returns
    ''' whatever the handler leaves there.
    ''' </summary>
    Public Event onFontRequest(ByRef face As String, ByRef size As Integer)
    Public Event onMatchGeneration(ByVal active As Boolean)
    Public Event onExecutionStartSilentEvent(ByVal exec As PSPlusExec)
    Public Event onExecutionEndSilentEvent(ByVal exec As PSPlusExec)
    Public Event onExecutionStart()
    Public Event onExecutionStart2(ByVal exec As PSPlusExec, ByVal cmd As String)
    Public Event onExecutionEnd(ByVal exec As PSPlusExec)
    Public Event onMOWPresent()
    Public Event onIntellisenseSettingChange(ByVal enabled As Boolean)
    Public Event ExecutionStatus(ByVal reason As _ExecutionError)

    ''' <summary>
    ''' A handler sets cancel to True to stop ProcessTrigger from passing the key on to the console.
    ''' </summary>
    Public Event beforeSpecialKeyPress(ByVal ascii As String, ByRef cancel As Boolean)
    Public Event processSpecialKeyPress(ByVal ascii As Integer, ByVal exec As PSPlusExec, ByRef result As String)

    Public Event beforeHostClosed(ByRef cancel As Boolean)
    Public Event afterHostClosed()
    ''' <summary>
    ''' Lets a handler take over tab completion: setting cancel reports that it handled completion,
    ''' and it can fill the match set, match type, quoting and last word through ByRef.
    ''' </summary>
    Public Event overrideTabCompletion(ByRef cancel As Boolean, ByVal _specialCharPressed As String, ByVal input As String, ByVal exec As PSP.RalleNix.PowerShell.PSPlusExec, ByRef addQuotes As Boolean, ByRef matchset() As String, ByRef matchtype As matchsettype, ByRef lastword As String)
    Public Event SysKeyPress(ByVal wParam As Integer, ByVal vkCode As Integer, ByVal scancode As Integer)
    Public Event onCtrlC(ByVal hwnd As Integer)
    Public Event afterSnippetInsertion()
    Public Event onTitleChange(ByVal Text As String)
    Public Event onHostInitialize(ByVal exec As PSPlusExec)
    Public Event onInputLoop(ByVal exec As PSPlusExec)

    Public Event beforeNativeAppStart(ByVal count As Integer)
    Public Event onNativeAppStart(ByVal name As String, ByVal pid As Integer)
    Public Event onNativeAppEnd(ByVal name As String, ByVal pid As Integer)
    Public Event afterNativeAppEnd(ByVal count As Integer)
    Public Event onContextOpened(ByRef info As String)
    Public Event onCmdExecute(ByVal cmd As String)
    ''' <summary>
    ''' Setting cancel to True in the handler is passed back to AddProfile's caller through the
    ''' ByRef argument.
    ''' </summary>
    Public Event onProfileAdded(ByVal text As String, ByVal id As Integer, ByRef cancel As Boolean)
    Public Event onFocusBlock(ByVal mode As Boolean)
    Public Event onMOWMenuActive(ByVal state As Boolean)
    Public Event onIntelliModeChange(ByVal value As Boolean)
    ' additions to allow tracking of the readiness of the host by the starter
    Public Event onHostReady()
    ''' <summary>
    ''' The handler supplies the code for a quick-click entry through the ByRef code argument.
    ''' </summary>
    Public Event GetQuickClickCode(ByVal guid As Guid, ByRef code As String)

    Sub hasInitialized()
        RaiseEvent onHostReady()
    End Sub

    Function GetCodeForQuickClick(ByVal guid As Guid) As String
        ' Returns an empty string when no handler is attached or none assigns code.
        Dim s As String = ""
        RaiseEvent GetQuickClickCode(guid, s)
        Return s
    End Function

    Sub MOWMenuVisible(ByVal state As Boolean)
        RaiseEvent onMOWMenuActive(state)
    End Sub


#End Region


#Region " child to parent "


    ''' <summary>
    ''' Returns the live dictionary rather than a copy.
    ''' </summary>
    Public Function GetAutoReplace() As Dictionary(Of String, String)
        Return _autoReplaceDict
    End Function

    Sub GetFontInformation(ByRef face As String, ByRef size As Integer)
        RaiseEvent onFontRequest(face, size)
    End Sub

    Sub BlockFocus(ByVal mode As Boolean)
        RaiseEvent onFocusBlock(mode)
    End Sub
    Sub AddProfile(ByVal text As String, ByVal id As Integer, ByRef cancel As Boolean)
        RaiseEvent onProfileAdded(text, id, cancel)
    End Sub

    Sub LogCmd(ByVal text As String)
        RaiseEvent onCmdExecute(text)
    End Sub
    Sub MatchGeneration(ByVal active As Boolean)
        RaiseEvent onMatchGeneration(active)
    End Sub


    Sub ExecutionStart()
        RaiseEvent onExecutionStart()
    End Sub

    Sub ExecutionStart2(ByVal exec As PSPlusExec, ByVal cmd As String)
        RaiseEvent onExecutionStart2(exec, cmd)
    End Sub
    Sub ExecutionEnd(ByVal exec As PSPlusExec)
        RaiseEvent onExecutionEnd(exec)
    End Sub


    Sub ExecutionStartSilentEvent(ByVal exec As PSPlusExec)
        RaiseEvent onExecutionStartSilentEvent(exec)
    End Sub

    Sub ExecutionEndSilentEvent(ByVal exec As PSPlusExec)
        RaiseEvent onExecutionEndSilentEvent(exec)
    End Sub
    Sub FlagMOW()
        RaiseEvent onMOWPresent()
    End Sub
    Function GetTypedText() As String
        ' Same pattern as GetCodeForQuickClick: the result is empty unless a handler writes into
        ' str.
        Dim str = ""
        RaiseEvent onContextOpened(str)
        Return str
    End Function

    ''' <summary>
    ''' Starts tracking native programs launched from the console; the first level watched is direct
    ''' children of this process.
    ''' </summary>
    Sub ApplicationStart(ByVal count As Integer)

        Try
            ' WMI polls every second for new Win32_Process instances whose parent is this process
            ' id.
            WMI_watcher.Query.QueryString = "select * from __InstanceCreationEvent WITHIN 1 WHERE TargetInstance ISA 'Win32_Process' AND TargetInstance.ParentProcessID=" & Process.GetCurrentProcess.Id
            WMI_watcher.Start()
            _watcherStarted = True
            ' The event is raised only after the watcher starts; if Start throws, the error is
            ' logged and the event is skipped.
            RaiseEvent beforeNativeAppStart(count)
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Raises the end event first, then, if tracking was started, stops both watchers and clears
    ''' the process stack.
    ''' </summary>
    Sub ApplicationEnd(ByVal count As Integer)
        Try
            RaiseEvent afterNativeAppEnd(count)
            If _watcherStarted = True Then
                WMI_watcher.Stop()
                _watcherStarted = False

                WMI_watcher_End.Stop()
                ' Walks the 1-based Collection from newest to oldest; each entry is
                ' "pid<Tab>path", so index 0 of the split is the pid and index 1 the path.
                For i As Integer = _nativeApps.Count To 1 Step -1
                    Dim xxx = Split(_nativeApps.Item(i), vbTab)
                    ' Only entries whose executable file name is ntvdm.exe (compared in lower
                    ' case) are killed here; a kill failure, such as the process having already
                    ' exited, is ignored.
                    If Path.GetFileName(xxx(1)).ToLower = "ntvdm.exe" Then
                        Try
                            Dim p As Process = Process.GetProcessById(CInt(xxx(0)))
                            p.Kill()
                        Catch

                        End Try
                    End If
                Next
                _nativeApps.Clear()
            End If


        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Stack of tracked native processes as "pid&lt;Tab&gt;path" strings keyed by pid; the last
    ''' item is the most recently started and is the one the watchers follow.
    ''' </summary>
    Private _nativeApps As New Collection
    ''' <summary>
    ''' Records a newly started child and moves both watchers down one level: deletion is now
    ''' watched for this pid, and creation for its children.
    ''' </summary>
    Sub ApplicationStarted(ByVal obj As System.Management.ManagementBaseObject)

        ' In WMI, Win32_Process.Handle holds the process id as a string, so CInt turns it into the
        ' pid used as the collection key.
        Dim s As String = obj.Properties("TargetInstance").Value.Properties("ExecutablePath").Value.ToString()
        Dim i As Int32 = CInt(obj.Properties("TargetInstance").Value.Properties("Handle").Value)

        RaiseEvent onNativeAppStart(s, i)

        SyncLock _nativeApps
            ' The key is the pid text; adding a pid that is already present makes Collection.Add
            ' throw an ArgumentException.
            _nativeApps.Add(i & vbTab & s, CStr(i))
            WMI_watcher_End.Query.QueryString = "select * from __InstanceDeletionEvent Within 1 where targetinstance isa 'win32_process' and targetinstance.handle=" & i
            WMI_watcher_End.Start()
            WMI_watcher.Query.QueryString = "select * from __InstanceCreationEvent WITHIN 1 WHERE TargetInstance ISA 'Win32_Process' AND TargetInstance.ParentProcessID=" & i
            WMI_watcher.Start()
        End SyncLock
    End Sub

    ''' <summary>
    ''' Pops the newest tracked process and points both watchers back at the previous one, so
    ''' tracking climbs back up the chain.
    ''' </summary>
    Sub ApplicationEnded(ByVal obj As System.Management.ManagementBaseObject)
        Dim i As Integer = 0
        Dim s As String = ""
        SyncLock _nativeApps
            ' Removes the last entry; the deletion watcher only ever targets the newest pid, so
            ' the ended process is that entry.
            _nativeApps.Remove(_nativeApps.Count)
            If _nativeApps.Count > 0 Then
                Dim p As Int32 = _nativeApps.Count
                Dim h = Split(_nativeApps.Item(p), vbTab)
                i = CInt(h(0))
                s = h(1)

                ' When returning to a parent, the watchers poll every 0.3 seconds instead of every
                ' second.
                WMI_watcher_End.Query.QueryString = "select * from __InstanceDeletionEvent Within .3 where targetinstance isa 'win32_process' and targetinstance.handle=" & i
                WMI_watcher_End.Start()
                WMI_watcher.Query.QueryString = "select * from __InstanceCreationEvent WITHIN .3 WHERE TargetInstance ISA 'Win32_Process' AND TargetInstance.ParentProcessID=" & i
                WMI_watcher.Start()
            End If
        End SyncLock
        ' When the stack became empty, the event is raised with an empty name and pid 0.
        RaiseEvent onNativeAppEnd(s, i)

    End Sub

    Friend Sub _onInputLoop(ByVal exec As PSPlusExec)
        ' Suppressed while IIState is True, which is the case while an editor request has
        ' interrupted the prompt, so the prompt reached by that request does not look like a
        ' user-visible prompt.
        If Not PSP.Components.PlusHost.main.IIState Then
            RaiseEvent onInputLoop(exec)
        End If

    End Sub

    Friend Sub _onTitleChange(ByVal text As String)
        RaiseEvent onTitleChange(text)
    End Sub
    Friend Sub _onInit(ByVal exec As PSPlusExec)
        RaiseEvent onHostInitialize(exec)
    End Sub
    Friend Function _onExit() As Boolean
        ' Returns True when no beforeHostClosed handler vetoed closing the host.
        Dim cancel As Boolean = False
        RaiseEvent beforeHostClosed(cancel)
        Return Not cancel
    End Function

    Function GetConsoleWindowTitle() As String
        ' Reads up to 1024 characters of title; a zero return from GetConsoleTitle is turned into
        ' a HostException built from the last Win32 error.
        Dim nSize As UInt32 = 1024
        Dim title As New System.Text.StringBuilder(CInt(nSize))
        If Native.GetConsoleTitle(title, nSize) = 0 Then
            Dim ErrorRecord As Host.HostException = _
           Native.CreateHostException(Marshal.GetLastWin32Error(), "GetConsoleWindowTitle", _
                   ErrorCategory.ResourceUnavailable, _
                   "The Win32 internal error ""{0}"" 0x{1:X} occurred when getting console window title. ")
            Throw ErrorRecord
        End If

        Return title.ToString()
    End Function

    ''' <summary>
    ''' Kind of completion list produced; tab completion handlers report it through the ByRef
    ''' matchtype argument.
    ''' </summary>
    Enum matchsettype
        cmdlet = 1
        objectmodel = 2
        tabcompletion = 3
        files = 4
        switch = 5
        unknown = 6
    End Enum

    Friend Function _onTabCompletion(ByVal _specialCharPressed As String, ByVal input As String, ByVal exec As PSPlusExec, ByRef addQuotes As Boolean, ByRef matchset As String(), ByRef matchtype As matchsettype) As Boolean
        Dim cancel As Boolean = False
        Dim lastword As String = ""
        ' Handlers may rewrite matchset, matchtype, addQuotes and lastword; lastword is then
        ' stored in pipeLastWord for the host to use.
        RaiseEvent overrideTabCompletion(cancel, _specialCharPressed, input, exec, addQuotes, matchset, matchtype, lastword)
        PSP.Components.PlusHost.main.pipeLastWord = lastword
        ' True means a handler took over completion and the default completion should be skipped.
        Return cancel

    End Function

    Function IsCmdlet(ByVal lastWord As String, ByRef isPSSnapInSpecified As Boolean) As Boolean
        Return PSP.RalleNix.PowerShell.PlusHostUserInterface.IsCommandLikeCmdlet(lastWord, isPSSnapInSpecified)
    End Function

    Function GenerateMatchSetOfCmdlets(ByVal lastWord As String, ByVal isPSSnapInSpecified As Boolean, ByVal exec As PSP.RalleNix.PowerShell.PSPlusExec, ByVal ci As CultureInfo) As String()
        Return PSP.RalleNix.PowerShell.PlusHostUserInterface.GenerateMatchSetOfCmdlets(lastWord, isPSSnapInSpecified, exec, ci)
    End Function

    Function GenerateMatchSetOfFiles(ByVal lastWord As String, ByVal exec As PSP.RalleNix.PowerShell.PSPlusExec, ByVal ci As CultureInfo, ByVal completingAtStartOfLine As Boolean) As String()
        Return PSP.RalleNix.PowerShell.PlusHostUserInterface.GenerateMatchSetOfFiles(lastWord, exec, ci, completingAtStartOfLine)
    End Function
    Function GenerateMatchSetFromCmdlet(ByVal line As String, ByVal lastWord As String, ByVal exec As PSP.RalleNix.PowerShell.PSPlusExec) As String()
        Return PSP.RalleNix.PowerShell.PlusHostUserInterface.GenerateMatchSetFromCmdlet(line, lastWord, exec)
    End Function

    Function GetLastWord(ByVal sentence As String, ByRef replacementIndexOut As Integer, ByRef closingQuote As String) As String
        ' Uses the code-expansion LastWordFinder; replacementIndexOut and closingQuote are filled
        ' through ByRef alongside the returned word.
        Dim lwf As New PSP.Components.CodeExpansion.CodeExpansion.LastWordFinder(sentence)
        Return lwf.FindLastWord(replacementIndexOut, closingQuote)

    End Function

    ''' <summary>
    ''' Down arrow inside a command that wraps onto several console rows: if at least one full row
    ''' of text lies after the cursor, the cursor moves down one row and True marks the key as
    ''' handled. Example: 80 columns, 200 characters, cursor at 50 gives 150 &gt;= 80, so it moves
    ''' down.
    ''' </summary>
    Function HandleArrowDown() As Boolean
        Dim cols, currentPos As Integer
        Dim thetext As String = GetCurrentText(currentPos, cols)
        If thetext.Length - currentPos >= cols Then
            MoveKeys(39, cols)
            Return True
        End If
        ' Otherwise the key counts as handled only while history is locked, so it is not used for
        ' history recall.
        Return PSP.Components.PlusHost.main._HistoryLocked
    End Function

    ''' <summary>
    ''' Up arrow: a cursor at or beyond the command's second row (position &gt;= cols) moves up one
    ''' row and locks history, so later arrows keep moving within the text.
    ''' </summary>
    Function HandleArrowUp() As Boolean
        Dim cols, currentPos As Integer
        GetCurrentText(currentPos, cols)
        If currentPos >= cols Then
            PSP.Components.PlusHost.main._HistoryLocked = True
            MoveKeys(37, cols)
            Return True
        End If
        Return PSP.Components.PlusHost.main._HistoryLocked
    End Function

    Private Sub MoveKeys(ByVal code As Integer, ByVal cols As Integer)
        ' Sends the given virtual key cols times, as passed to SendVKCode, then flags _changePos
        ' so the host knows the cursor was moved by injected keys.
        PSP.NativeAPI.Native.SendVKCode(code, cols)
        PSP.Components.PlusHost.main._changePos = True
    End Sub


    ''' <summary>
    ''' Handles trigger characters typed at the console; a beforeSpecialKeyPress handler can veto
    ''' the key.
    ''' </summary>
    Sub ProcessTrigger(ByVal ascii As String)
        Dim obj = New Object
        Try
            Dim cancel As Boolean = False
            RaiseEvent beforeSpecialKeyPress(ascii, cancel)
            SyncLock obj
                If Not cancel Then
                    If PSP.Components.PlusHost.main.EngineState = PSP.Components.PlusHost.main.EngineStateMode.InputLoop Then
                        ' A colon is recorded as a Tab trigger, so both start the same completion
                        ' path in the host.
                        If ascii = ":" Then
                            PSP.Components.PlusHost.main._specialCharPressed = vbTab
                        Else
                            PSP.Components.PlusHost.main._specialCharPressed = ascii
                        End If

                        ' A Tab is not typed into the console; only the interrupt is sent. Any
                        ' other trigger character is typed first so it stays on the command line.
                        If ascii = vbTab Then
                            Me.InterruptInputLoop()
                        Else
                            PSP.NativeAPI.Native.SendChar(ascii)
                            Me.InterruptInputLoop()
                        End If

                    ElseIf PSP.Components.PlusHost.main.EngineState = PSP.Components.PlusHost.main.EngineStateMode.InputLoopWithoutTabexpansion Then
                        PSP.NativeAPI.Native.SendChar(ascii)
                    End If
                End If
            End SyncLock
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        End Try

    End Sub

    Friend Sub SetEngineState(ByVal state As PSP.Components.PlusHost.main.EngineStateMode)
        PSP.Components.PlusHost.main.EngineState = state
    End Sub

#End Region

    Private Function GetBufferInfo() As Native.CONSOLE_SCREEN_BUFFER_INFO

        ' Uses the active screen buffer, which can differ from standard output when another buffer
        ' has been made active.
        Dim standardOut As Microsoft.Win32.SafeHandles.SafeFileHandle = ConsoleControl.GetActiveScreenBufferHandle
        Return ConsoleControl.GetConsoleScreenBufferInfo(standardOut)


    End Function

    'utility function

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> ReadOnly Property isContinuePrompt() As Boolean
        Get
            Return PSP.Components.PlusHost.main._continuePrompt
        End Get
    End Property
    ''' <summary>
    ''' Guards against a second start; it is reset when the worker completes.
    ''' </summary>
    Private _isRunning As Boolean = False

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> Friend ReadOnly Property PSPlusHost() As PSP.Components.PlusHost.ConsoleHost.PSPlusHost
        Get
            Return PSP.Components.PlusHost.ConsoleHost.PSPlusHost.theConsoleHost
        End Get
    End Property

    Sub Init(ByVal initialObjects As Microsoft.VisualBasic.Collection, ByVal parent As PSPlusApp)
        ' Parent and initial objects are updated even when the host is already running, because
        ' the guard comes after these assignments.
        _parent = parent
        _initObjects = initialObjects

        If _isRunning Then Exit Sub
        'If the host is running already, it should not run again!.

        If PSP.NativeAPI.Native.GetConsoleWindow = IntPtr.Zero Then
            CLog.WriteLog("emergency console allocation")
            PSP.NativeAPI.Native.AllocConsole()
        End If

        _isRunning = True
        ' Registers this instance with main so the host side can reach it.
        PSP.Components.PlusHost.main._hostControl = Me


        ' Types a space followed by a backspace, which leaves the command line unchanged.
        NativeAPI.Native.SendText(" " & vbBack)
        CLog.WriteLog("starting PS worker thread")
        Me.WorkerThread1.RunWorkerAsync()


    End Sub
    Private _parent As PSPlusApp

    ''' <summary>
    ''' Serialises editor requests that share the pipe fields on main: completions, line reads, ID
    ''' reads and every execute path.
    ''' </summary>
    Private _locker As New Object

    Sub SendText(ByVal code As String)
        PSP.NativeAPI.Native.SendText(code)
    End Sub


    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> Property MOWIsEnabled() As Boolean
        Get
            Return PSP.Components.PlusHost.main._mowactive
        End Get
        Set(ByVal value As Boolean)
            PSP.Components.PlusHost.main._mowactive = value
        End Set
    End Property

    ''' <summary>
    ''' Reads the same _mowactive flag as MOWIsEnabled, but its setter also raises
    ''' onIntelliModeChange and sets _reset.
    ''' </summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> Property MOWMenuEnabled() As Boolean
        Get

            Return PSP.Components.PlusHost.main._mowactive

        End Get
        Set(ByVal value As Boolean)
            ' The change event is raised before the flags change, so handlers still see the old
            ' _mowactive value.
            RaiseEvent onIntelliModeChange(value)

            If value = False Then
                PSP.Components.PlusHost.main._reset = True
                PSP.Components.PlusHost.main._mowactive = False
            Else
                PSP.Components.PlusHost.main._reset = True
                PSP.Components.PlusHost.main._mowactive = True
            End If

        End Set
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> Property UseIntellisense() As Boolean
        Get
            Return PSP.Components.PlusHost.main._useIntellisense
        End Get
        Set(ByVal value As Boolean)
            ' Writes only when the value differs.
            If PSP.Components.PlusHost.main._useIntellisense <> value Then
                PSP.Components.PlusHost.main._useIntellisense = value
            End If
        End Set
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> Property TabSize() As Integer
        Get
            Return PSP.Components.PlusHost.main._tabSize
        End Get
        Set(ByVal value As Integer)
            ' Accepts 0 through 19; any other value is ignored and the old size stays.
            If value >= 0 And value < 20 Then
                PSP.Components.PlusHost.main._tabSize = value
            End If

        End Set
    End Property

    Function isAtEnd() As Boolean
        Dim currentpos, i As Integer
        Dim thetext As String = GetCurrentText(currentpos, i)
        ' Compares against the trimmed text, so trailing spaces after the cursor still count as
        ' being at the end.
        Return (currentpos = thetext.Length)
    End Function

    Function GetCurrentText() As String
        Dim pos As Integer = 0
        Return GetCurrentText(pos)
    End Function
    Function GetCurrentTextPos() As String
        Dim pos As Integer = 0
        Dim s As String = GetCurrentText(pos)
        ' Marks the cursor with a bar; text "abc" with position 1 gives "a|bc".
        Return s.Substring(0, pos) & "|" & s.Substring(pos)
    End Function

    Function GetCurrentText(ByRef currentPosition As Integer) As String
        Dim xx As Integer = 0
        Return GetCurrentText(currentPosition, xx)
    End Function

    ''' <summary>
    ''' Rebuilds the current command from console screen cells, starting at the prompt position
    ''' saved in main._startPosition; currentPosition becomes the cursor's offset from that start,
    ''' and cols the buffer width.
    ''' </summary>
    Function GetCurrentText(ByRef currentPosition As Integer, ByRef cols As Integer) As String

        Dim text As String = ""

        ' Note: The code in the functions GetCurrentText and GetLines and GetEditorCaret has
        ' been specifically added to overcome the problem when the buffer width and the window
        ' width are different.  This is actually the reason that the native implementation of
        ' this function does not works.
        ' It also works when the console is maximized.

        Try
            ' The buffer width, not the window width, sets where lines wrap, so all row arithmetic
            ' below uses BufferSize.X.
            Dim sbi As Native.CONSOLE_SCREEN_BUFFER_INFO = GetBufferInfo()

            ' Limit the entries that we look for to the current command
            ' This will prevent us from finding something that happened
            ' earlier in the buffer
            Dim maxCommandLength As Integer = 1000


            cols = sbi.BufferSize.X


            ' Reading starts at the prompt's row, and the first character index inside that row is
            ' the prompt's column.
            Dim curPos = PSP.Components.PlusHost.main._startPosition.Y
            ' Just to be even more accurate, we want to start with the
            ' position in the buffer where our prompt was drawn
            ' We'll also go there at the end so that cursor replacement is proper
            Dim startPos As Integer = PSP.Components.PlusHost.main._startPosition.X


            ' Calculate how many lines to go
            Dim rowCount As Integer = CType(Math.Ceiling((startPos + maxCommandLength) / cols), Integer)

            ' Assuming that the command starts at the beginning of the line,
            ' get the index of the first row after the cursor
            Dim ending As Integer = curPos + rowCount


            'step through all the cells between start and finish markers
            currentPosition = sbi.CursorPosition.X + (sbi.CursorPosition.Y * cols) - (PSP.Components.PlusHost.main._startPosition.X + (PSP.Components.PlusHost.main._startPosition.Y * cols))


            ' Covers the prompt column plus 1000 characters and one spare row. Example: cols 80,
            ' prompt at column 2 gives rowCount = Ceiling(1002 / 80) = 13, so 80 * 14 = 1120
            ' cells; with the prompt row at 10 and the cursor at (5, 11), currentPosition is 5 +
            ' 880 - (2 + 800) = 83.
            Dim cellsToRead As Integer = cols * (rowCount + 1)


            Dim rect As Native.SMALL_RECT
            Dim cTarget As Native.Coord
            Dim bufferPtr As IntPtr

            ' A VB array declared with upper bound cellsToRead has cellsToRead + 1 elements.
            Dim buffer(cellsToRead) As Native.CHAR_INFO
            Dim coordBufferCoord As Native.Coord
            coordBufferCoord.X = CShort(cols)
            coordBufferCoord.Y = CShort(ending)

            cTarget.X = 0
            cTarget.Y = 0

            ' Reads whole rows from the prompt row down to the end row, so buffer index 0 is
            ' column 0 of the prompt row.
            rect.Top = CShort(curPos)
            rect.Left = 0
            rect.Bottom = CShort(ending)
            rect.Right = CShort(cols - 1)

            ' Reads from the handle returned by GetStdHandle, while the cursor comes from the
            ' active screen buffer.
            bufferPtr = Native.GetStdHandle(4294967285UI)
            Native.ReadConsoleOutput(bufferPtr, buffer, coordBufferCoord, cTarget, rect)
            Dim i As Integer
            Dim sb As New System.Text.StringBuilder ' String
            Dim spaceCount As Integer = 0


            ' Index startPosition.X is the first character after the prompt; the scan covers at
            ' most 1001 cells.
            For i = PSP.Components.PlusHost.main._startPosition.X To PSP.Components.PlusHost.main._startPosition.X + maxCommandLength
                If buffer(i).UnicodeChar = 32 Then
                    spaceCount += 1
                    ' More than ten spaces in a row are taken as the end of the command: up to ten
                    ' spaces are kept and the eleventh stops the scan.
                    If (spaceCount > 10) Then
                        Exit For
                    End If
                Else
                    spaceCount = 0
                End If
                sb.Append(ChrW(buffer(i).UnicodeChar))
            Next
            ' Trim removes the spaces kept before the stop and any leading spaces; a read failure
            ' returns an empty string.
            text = sb.ToString.Trim

        Catch
            'ignore
        End Try

        Return text
    End Function

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> ReadOnly Property ThreadID() As Integer
        Get
            Return PSP.Components.PlusHost.main._threadID
        End Get

    End Property

    ''' <summary>
    ''' SelectSnippet also sets this flag directly while its dialog is open.
    ''' </summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> Property FocusBlock() As Boolean
        Get
            Return PSP.Components.PlusHost.main._focusblock
        End Get
        Set(ByVal value As Boolean)
            PSP.Components.PlusHost.main._focusblock = value
        End Set
    End Property

#Region " hotkey managment "

    'th efollowing functions are only usable aferwards, since the script has to run. Therefore these calls have to be detached


    Overloads Sub AddHotKey(ByVal c As String)
        ' Asc uses only the first character of c.
        AddHotKey(Asc(c))
    End Sub

    Overloads Sub RemoveHotKey(ByVal c As String)
        RemoveHotKey(Asc(c))
    End Sub

#End Region

    'ICode/IProcessEditor
    Sub CtrlC()
        ' Generates Ctrl+C through the native helper rather than through the console.
        Native.GenerateCTRL()
    End Sub

    ''' <summary>
    ''' Asks the host to build a completion list for sentence. The request goes through the pipe
    ''' fields under _locker and waits up to about 10.5 seconds; the result is advancedResult when
    ''' set, otherwise pipeResultDict.
    ''' </summary>
    Function GetContextMenu(ByVal sentence As String, ByVal remainingsentence As String, ByVal triggername As String, ByRef lastword As String, ByRef AddQuotes As String, ByVal MoreToFollow As Boolean, ByRef offset As String) As Object
        ' Gives a busy host up to one second to reach idle before the state check.
        Me.WaitForIdle(1000)

        Select Case PSP.Components.PlusHost.main.EngineState
            Case PSP.Components.PlusHost.main.EngineStateMode.Busy, PSP.Components.PlusHost.main.EngineStateMode.InputLoopWithoutTabexpansion
                RaiseEvent ExecutionStatus(_ExecutionError.HostBusy)
                Return Nothing
        End Select

        SyncLock _locker


            PSP.Components.PlusHost.main._specialCharPressed = triggername
            PSP.Components.PlusHost.main.UIState = PSP.Components.PlusHost.main.UIStateModes.Editor
            ' Command name the host side uses to recognise a completion request.
            PSP.Components.PlusHost.main.pipeCmd = "__matchset"

            PSP.Components.PlusHost.main.pipeData = sentence
            PSP.Components.PlusHost.main._remainingSentence = remainingsentence
            PSP.Components.PlusHost.main.pipeLastWord = triggername

            PSP.Components.PlusHost.main.pipeResultString = Nothing
            PSP.Components.PlusHost.main.pipeMulti = MoreToFollow
            ' Cleared before waking the host; WaitForHost then waits for the host to set it again.
            GlobalVars.manualEvent.Reset()
            ' Marks an editor request in flight, which suppresses onInputLoop until it is cleared.
            PSP.Components.PlusHost.main.IIState = True
            Dim bmode = ""

            ' At the prompt the host is woken by keystrokes; in MultiLoop it is woken through
            ' editorEvent; in any other state nothing wakes it and the wait runs out.
            If PSP.Components.PlusHost.main.EngineState = PSP.Components.PlusHost.main.EngineStateMode.InputLoop Then
                bmode = "IL"
                Me.InterruptInputLoop()
            ElseIf PSP.Components.PlusHost.main.EngineState = PSP.Components.PlusHost.main.EngineStateMode.MultiLoop Then
                bmode = "RE"
                Me.ReleaseExecutor()
            End If


            ' Handlers are told completion is running for exactly the length of the wait.
            RaiseEvent onMatchGeneration(True)

            Me.WaitForHost(10000)
            RaiseEvent onMatchGeneration(False)
            PSP.Components.PlusHost.main.IIState = False

            ' The host may have rewritten the last word; it is copied back to the caller before
            ' the UI returns to console mode.
            lastword = PSP.Components.PlusHost.main.pipeLastWord
            PSP.Components.PlusHost.main.UIState = PSP.Components.PlusHost.main.UIStateModes.Console


        End SyncLock

        ' The host leaves the replacement offset in pipeData; it is cleared so the next request
        ' starts empty.
        offset = PSP.Components.PlusHost.main.pipeData
        PSP.Components.PlusHost.main.pipeData = ""
        If PSP.Components.PlusHost.main.advancedResult IsNot Nothing Then
            Return PSP.Components.PlusHost.main.advancedResult
        Else
            Return PSP.Components.PlusHost.main.pipeResultDict
        End If

    End Function
    ''' <summary>
    ''' Waits for manualEvent: 500 ms first, then up to ten waits of milliseconds / 10 each. For
    ''' 10000 that is at most 500 + 10 * 1000 = 10500 ms, after which ExecutionFailed is raised.
    ''' </summary>
    Private Sub WaitForHost(ByVal milliseconds As Integer)
        Dim counter As Integer
        If Not GlobalVars.manualEvent.WaitOne(500, False) Then
            counter = 1
            While Not GlobalVars.manualEvent.WaitOne(CInt(milliseconds / 10), False)

                ' Keeps the UI thread pumping messages while it waits.
                Application.DoEvents()

                '    waitfor additional 0,5 seconds before camceling, but only if cc results is active

                If GlobalVars.codecompletiondialogvisible Then
                    counter -= 1
                End If

                counter += 1
                If counter > 10 Then
                    RaiseEvent ExecutionStatus(_ExecutionError.ExecutionFailed)
                    Exit While
                End If
            End While

        End If

    End Sub

    'IProcessEditor
    Public Sub ESCDelete()
        ' Busy host: Escape is sent. Any other state: two virtual-key sequences are injected into
        ' the console instead.
        Select Case PSP.Components.PlusHost.main.EngineState
            Case PSP.Components.PlusHost.main.EngineStateMode.Busy
                Me.SendEsc()

            Case Else
                Native.SendVKCode(36, 1)
                Native.SendVKCode(46, 256)

        End Select

    End Sub

    'IProcessEditor


    Function GetCurrentLine() As String()

        ' Returns two strings from the host, pipeCmdLine1 and pipeCmdLine2; both stay empty when
        ' the host does not answer within about 2.5 seconds.
        Select Case PSP.Components.PlusHost.main.EngineState
            Case PSP.Components.PlusHost.main.EngineStateMode.Busy
                RaiseEvent ExecutionStatus(_ExecutionError.HostBusy)
                Return Nothing
        End Select

        SyncLock _locker

            PSP.Components.PlusHost.main.pipeCmdLine1 = ""
            PSP.Components.PlusHost.main.pipeCmdLine2 = ""

            PSP.Components.PlusHost.main.UIState = PSP.Components.PlusHost.main.UIStateModes.Editor
            PSP.Components.PlusHost.main.pipeCmd = "__getline"
            PSP.Components.PlusHost.main.IIState = True

            If PSP.Components.PlusHost.main.EngineState = PSP.Components.PlusHost.main.EngineStateMode.InputLoop Then
                Me.InterruptInputLoop()
            ElseIf PSP.Components.PlusHost.main.EngineState = PSP.Components.PlusHost.main.EngineStateMode.MultiLoop Then
                ReleaseExecutor()
            End If

            ' UI state goes back to console mode before the wait here, unlike the execute paths,
            ' which restore it after waiting.
            PSP.Components.PlusHost.main.UIState = PSP.Components.PlusHost.main.UIStateModes.Console
            Me.WaitForHost(2000)
            PSP.Components.PlusHost.main.IIState = False

        End SyncLock
        Dim h(1) As String
        h(0) = PSP.Components.PlusHost.main.pipeCmdLine1
        h(1) = PSP.Components.PlusHost.main.pipeCmdLine2


        Return h

    End Function


    'IProcessEditor
    Function GetCurrentID() As String()
        ' Returns the host's ID information string, or Nothing when the host does not fill
        ' pipeResultString in time.
        Select Case PSP.Components.PlusHost.main.EngineState
            Case PSP.Components.PlusHost.main.EngineStateMode.Busy
                RaiseEvent ExecutionStatus(_ExecutionError.HostBusy)
                Return Nothing
        End Select
        SyncLock _locker

            PSP.Components.PlusHost.main.pipeCmdLine1 = ""
            PSP.Components.PlusHost.main.pipeCmdLine2 = ""
            PSP.Components.PlusHost.main.pipeResultString = Nothing

            PSP.Components.PlusHost.main.UIState = PSP.Components.PlusHost.main.UIStateModes.Editor

            PSP.Components.PlusHost.main.pipeCmd = "__getIDInformation"
            PSP.Components.PlusHost.main.IIState = True

            ' Calls both wake-up paths: the keystrokes act on the prompt, and ReleaseExecutor does
            ' nothing unless the engine is in MultiLoop.
            Me.InterruptInputLoop()
            ReleaseExecutor()
            Me.WaitForHost(2000)

            PSP.Components.PlusHost.main.IIState = False

            PSP.Components.PlusHost.main.UIState = PSP.Components.PlusHost.main.UIStateModes.Console

        End SyncLock
        Return PSP.Components.PlusHost.main.pipeResultString

    End Function


    'IProcessEditor
    ' this signal tells the host that no further processing will be started
    Public Sub ReleaseHost()
        ' Clears multi-command mode and the pending command, restores the MOW menu if AcquireHost
        ' turned it off, then releases the executor.
        PSP.Components.PlusHost.main.pipeMulti = False
        PSP.Components.PlusHost.main.pipeCmd = ""
        If _mowtemp = True Then
            MOWMenuEnabled = True
            _mowtemp = False
        End If
        Me.ReleaseExecutor()

    End Sub

    'ICode
    'IProcessEditor
    Public Sub ReleaseExecutor()

        ' Acts only in MultiLoop. manualEvent is reset before editorEvent is set, so a following
        ' WaitForHost waits for this run and not for an earlier signal.
        If PSP.Components.PlusHost.main.EngineState = PSP.Components.PlusHost.main.EngineStateMode.MultiLoop Then
            SyncLock PSP.Components.PlusHost.main.pulsebackobject
                GlobalVars.manualEvent.Reset()
                Thread.Sleep(20)
                GlobalVars.editorEvent.Set()
            End SyncLock
        End If
    End Sub

    'ICode
    Sub InterruptInputLoop()
        ' Wakes a host waiting at the prompt by injecting keystrokes that end in a Tab, the same
        ' key ProcessTrigger uses to start host-side processing.
        Dim bmode As Boolean
        ' Reset before the keys are sent, so only a signal produced by this interrupt ends the
        ' caller's wait.
        GlobalVars.manualEvent.Reset()
        Dim codemode As Native.ConsoleModes = PSP.RalleNix.PowerShell.ConsoleControl.ConsoleMode
        Dim reinstate As Boolean = False

        ' Console insert mode is switched on if it is off, so the injected space is inserted
        ' rather than overwriting the character under the cursor; the original mode is restored
        ' afterwards.
        If (codemode And Native.ConsoleModes.Insert) = 0 Then
            reinstate = True
            PSP.RalleNix.PowerShell.ConsoleControl.ConsoleMode = codemode Or Native.ConsoleModes.Insert Or Native.ConsoleModes.Extended
        End If

        bmode = (PSP.Components.PlusHost.main.EngineState = PSP.Components.PlusHost.main.EngineStateMode.InputLoop Or PSP.Components.PlusHost.main.EngineState = PSP.Components.PlusHost.main.EngineStateMode.MultiLoop)

        Native.SendChar(" "c)
        Native.SendVKCode(37, 1)

        Native.SendTab()

        If reinstate Then
            PSP.RalleNix.PowerShell.ConsoleControl.ConsoleMode = codemode
        End If


        ' Short pause so the console can take in the keystrokes before the caller continues.
        System.Threading.Thread.Sleep(20)
    End Sub

    ''' <summary>
    ''' True at once when the engine is at a prompt, False for state value 0; otherwise waits up to
    ''' timeout milliseconds for main.pulseobject to be pulsed.
    ''' </summary>
    Function WaitForExecutor(ByVal timeout As Integer) As Boolean
        Select Case PSP.Components.PlusHost.main.EngineState
            Case PSP.Components.PlusHost.main.EngineStateMode.InputLoop, PSP.Components.PlusHost.main.EngineStateMode.InputLoopWithoutTabexpansion
                Return True
            Case CType(0, PSP.Components.PlusHost.main.EngineStateMode)
                Return False
        End Select


        SyncLock PSP.Components.PlusHost.main.pulseobject
            If Not Monitor.Wait(PSP.Components.PlusHost.main.pulseobject, timeout) Then Return False
        End SyncLock
        Thread.Sleep(1) ' allow the ui thread to execute and shutdown attachment to console

        Return True
    End Function

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> ReadOnly Property isBusy() As Boolean
        Get
            Return (PSP.Components.PlusHost.main.EngineState = PSP.Components.PlusHost.main.EngineStateMode.Busy)
        End Get
    End Property

    'ICode
    Function AcquireHost() As Boolean
        ' Puts the host into MultiLoop so several requests can run one after another; it returns
        ' whether MultiLoop was reached and changes nothing when the host is Busy.
        Select Case PSP.Components.PlusHost.main.EngineState
            Case PSP.Components.PlusHost.main.EngineStateMode.Busy
                Return False
            Case PSP.Components.PlusHost.main.EngineStateMode.MultiLoop
                Return True
        End Select
        PSP.Components.PlusHost.main.IIState = True
        If PSP.Components.PlusHost.main.EngineState = PSP.Components.PlusHost.main.EngineStateMode.InputLoop Then
            ' editorEvent is reset before the __init request, so the executor then waits for
            ' ReleaseExecutor.
            GlobalVars.editorEvent.Reset()
            PSP.Components.PlusHost.main.pipeMulti = True
            PSP.Components.PlusHost.main.pipeCmd = "__init"
            Me.InterruptInputLoop()


        End If
        Application.DoEvents()
        ' Waits up to 500 + 10 * 50 = 1000 ms for the host to enter MultiLoop.
        Me.WaitForHost(500)
        PSP.Components.PlusHost.main.IIState = False

        Dim x As Boolean = (PSP.Components.PlusHost.main.EngineState = PSP.Components.PlusHost.main.EngineStateMode.MultiLoop)
        ' While MOW is active and the host is acquired, the menu is turned off and _mowtemp
        ' remembers that ReleaseHost must turn it back on.
        If PSP.Components.PlusHost.main._mowactive Then
            If x Then
                _mowtemp = MOWMenuEnabled
                MOWMenuEnabled = False
            End If

        End If
        Return x
    End Function

    'ICode
    Sub ShowGrid(ByVal cmd As String)
        ' Sends cmd to the host as an __sod request only at the prompt; in any other state it does
        ' nothing, and it never waits for a result.
        Select Case PSP.Components.PlusHost.main.EngineState
            Case PSP.Components.PlusHost.main.EngineStateMode.Busy

                Exit Sub
            Case PSP.Components.PlusHost.main.EngineStateMode.MultiLoop

                Exit Sub

            Case PSP.Components.PlusHost.main.EngineStateMode.InputLoop

                PSP.Components.PlusHost.main.pipeMulti = False
                PSP.Components.PlusHost.main.pipeCmd = "__sod"
                PSP.Components.PlusHost.main.pipeData = cmd
                Me.InterruptInputLoop()

                Exit Sub


        End Select

    End Sub

    'ICode
    Private Function _Execute(ByVal code As String) As Collection(Of PSObject)
        Return _Execute(code, Nothing)
    End Function

    'ICode
    Function _ExecuteUI(ByVal code As String, ByVal obj As PSObject) As Collection(Of PSObject)
        ' Same handshake as _Execute but with no WaitForHost, so it returns whatever pipeResult
        ' holds when the lock is released.
        If PSP.Components.PlusHost.main.EngineState = CType(0, PSP.Components.PlusHost.main.EngineStateMode) Then Return Nothing
        Dim control As Object = Nothing
        If PSP.Components.PlusHost.main.debugControl IsNot Nothing Then
            If PSP.Components.PlusHost.main.debugControl IsNot Nothing Then control = PSP.Components.PlusHost.main.debugControl
        End If

        ' A busy host gets up to one second to reach idle; if it is still busy, the request is
        ' rejected with HostBusy.
        If PSP.Components.PlusHost.main.EngineState = PSP.Components.PlusHost.main.EngineStateMode.Busy OrElse PSP.Components.PlusHost.main.EngineState = PSP.Components.PlusHost.main.EngineStateMode.InputLoopWithoutTabexpansion Then Me.WaitForIdle(1000)

        Select Case PSP.Components.PlusHost.main.EngineState
            Case PSP.Components.PlusHost.main.EngineStateMode.Busy, PSP.Components.PlusHost.main.EngineStateMode.InputLoopWithoutTabexpansion
                RaiseEvent ExecutionStatus(_ExecutionError.HostBusy)
                Return Nothing
        End Select
        SyncLock _locker
            PSP.Components.PlusHost.main.UIState = PSP.Components.PlusHost.main.UIStateModes.Editor
            PSP.Components.PlusHost.main.pipeCmd = code
            PSP.Components.PlusHost.main.pipeInputObject = obj
            PSP.Components.PlusHost.main.IIState = True
            If PSP.Components.PlusHost.main.EngineState = PSP.Components.PlusHost.main.EngineStateMode.InputLoop Then
                Me.InterruptInputLoop()


            ElseIf PSP.Components.PlusHost.main.EngineState = PSP.Components.PlusHost.main.EngineStateMode.MultiLoop Then
                ReleaseExecutor()
            End If

            PSP.Components.PlusHost.main.IIState = False


            PSP.Components.PlusHost.main.UIState = PSP.Components.PlusHost.main.UIStateModes.Console

        End SyncLock
        PSP.Components.PlusHost.main.pipeData = ""
        Return PSP.Components.PlusHost.main.pipeResult

    End Function
    'ICode
    Function _Execute(ByVal code As String, ByVal obj As PSObject) As Collection(Of PSObject)
        ' Runs code in the host with the pipeFlags already set by the public Execute overloads,
        ' passing obj as the pipeline input, then waits up to about 10.5 seconds and returns
        ' pipeResult. State value 0 returns Nothing at once.
        If PSP.Components.PlusHost.main.EngineState = CType(0, PSP.Components.PlusHost.main.EngineStateMode) Then Return Nothing
        Dim control As Object = Nothing
        If PSP.Components.PlusHost.main.debugControl IsNot Nothing Then
            If PSP.Components.PlusHost.main.debugControl IsNot Nothing Then control = PSP.Components.PlusHost.main.debugControl
        End If

        If PSP.Components.PlusHost.main.EngineState = PSP.Components.PlusHost.main.EngineStateMode.Busy OrElse PSP.Components.PlusHost.main.EngineState = PSP.Components.PlusHost.main.EngineStateMode.InputLoopWithoutTabexpansion Then Me.WaitForIdle(1000)

        Select Case PSP.Components.PlusHost.main.EngineState
            Case PSP.Components.PlusHost.main.EngineStateMode.Busy, PSP.Components.PlusHost.main.EngineStateMode.InputLoopWithoutTabexpansion
                RaiseEvent ExecutionStatus(_ExecutionError.HostBusy)
                Return Nothing
        End Select
        SyncLock _locker
            PSP.Components.PlusHost.main.UIState = PSP.Components.PlusHost.main.UIStateModes.Editor
            PSP.Components.PlusHost.main.pipeCmd = code
            PSP.Components.PlusHost.main.pipeInputObject = obj
            PSP.Components.PlusHost.main.IIState = True
            If PSP.Components.PlusHost.main.EngineState = PSP.Components.PlusHost.main.EngineStateMode.InputLoop Then
                Me.InterruptInputLoop()


            ElseIf PSP.Components.PlusHost.main.EngineState = PSP.Components.PlusHost.main.EngineStateMode.MultiLoop Then
                ReleaseExecutor()
            End If

            ' Blocks the caller while the UI keeps pumping messages inside WaitForHost.
            Me.WaitForHost(10000)

            PSP.Components.PlusHost.main.IIState = False


            PSP.Components.PlusHost.main.UIState = PSP.Components.PlusHost.main.UIStateModes.Console

        End SyncLock
        ' pipeData is cleared so leftovers from this run do not reach the next request.
        PSP.Components.PlusHost.main.pipeData = ""
        Return PSP.Components.PlusHost.main.pipeResult

    End Function


    'ICode
    Friend Sub ExecuteAndReturn(ByVal code As String, Optional ByVal echo As Boolean = False)
        ' Fire-and-forget execution: the code is handed to the host and this returns without
        ' waiting for a result.
        If PSP.Components.PlusHost.main.EngineState = CType(0, PSP.Components.PlusHost.main.EngineStateMode) Then Exit Sub
        Me.WaitForIdle(1000)

        If PSP.Components.PlusHost.main.EngineState = PSP.Components.PlusHost.main.EngineStateMode.Busy Or PSP.Components.PlusHost.main.EngineState = PSP.Components.PlusHost.main.EngineStateMode.InputLoopWithoutTabexpansion Then
            Dim codefragment As String = ""
            ' The busy message shows code of up to 1100 characters in full; longer code is cut to
            ' its first 1000 characters plus "...". A 1050-character command appears whole.
            If code.Length > 1100 Then
                codefragment = code.Substring(0, 1000) & vbCrLf & "..."
            Else
                codefragment = code
            End If

            DevComponents.DotNetBar.MessageBoxEx.Show("The host is currently executing another command and is in a busy state. " & vbCrLf & vbCrLf & "Your request to execute this command has been cancelled:" & vbCrLf & codefragment, "Host Busy", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' Clears the execute-wait flag so nothing keeps waiting for a command that was
            ' refused.
            GlobalVars.bExecuteWait = False
            RaiseEvent ExecutionStatus(_ExecutionError.HostBusy)
            Exit Sub
        End If

        SyncLock _locker
            If echo Then
                ' echo picks between a public run that shows the command and one that runs it
                ' without echoing.
                PSP.Components.PlusHost.main.pipeFlags = PSP.Components.PlusHost.main.EnumPipeFlags.ExecPublicly
            Else
                PSP.Components.PlusHost.main.pipeFlags = PSP.Components.PlusHost.main.EnumPipeFlags.ExecPubliclyWithoutEcho
            End If
            PSP.Components.PlusHost.main.UIState = PSP.Components.PlusHost.main.UIStateModes.Editor
            PSP.Components.PlusHost.main.pipeCmd = code
            PSP.Components.PlusHost.main.pipeInputObject = Nothing
            If PSP.Components.PlusHost.main.EngineState = PSP.Components.PlusHost.main.EngineStateMode.InputLoop Then
                Me.InterruptInputLoop()

            ElseIf PSP.Components.PlusHost.main.EngineState = PSP.Components.PlusHost.main.EngineStateMode.MultiLoop Then
                ReleaseExecutor()
            End If



            PSP.Components.PlusHost.main.UIState = PSP.Components.PlusHost.main.UIStateModes.Console


        End SyncLock


    End Sub

    'ICode
    Private Sub WaitForIdle(ByVal milliseconds As Object)
        GlobalVars.idleEvent.WaitOne(milliseconds, False)
    End Sub

    'ICode
    Private Function _ExecuteReturnString(ByVal code As String) As String
        Dim control As Object = Nothing

        Me.WaitForIdle(1000)

        If PSP.Components.PlusHost.main.EngineState = PSP.Components.PlusHost.main.EngineStateMode.Busy Or PSP.Components.PlusHost.main.EngineState = PSP.Components.PlusHost.main.EngineStateMode.InputLoopWithoutTabexpansion Then
            RaiseEvent ExecutionStatus(_ExecutionError.HostBusy)
            Return Nothing
        End If
        If PSP.Components.PlusHost.main.debugControl IsNot Nothing Then control = PSP.Components.PlusHost.main.debugControl

        SyncLock _locker

            PSP.Components.PlusHost.main.UIState = PSP.Components.PlusHost.main.UIStateModes.Editor

            PSP.Components.PlusHost.main.pipeCmd = code

            ' Cleared first, so an empty result means the host wrote nothing.
            PSP.Components.PlusHost.main.pipeData = ""
            PSP.Components.PlusHost.main.IIState = True
            If PSP.Components.PlusHost.main.EngineState = PSP.Components.PlusHost.main.EngineStateMode.InputLoop Then
                Me.InterruptInputLoop()
            ElseIf PSP.Components.PlusHost.main.EngineState = PSP.Components.PlusHost.main.EngineStateMode.MultiLoop Then
                ReleaseExecutor()
            End If

            PSP.Components.PlusHost.main.UIState = PSP.Components.PlusHost.main.UIStateModes.Console


            Me.WaitForHost(5000)
            PSP.Components.PlusHost.main.IIState = False


        End SyncLock

        Return PSP.Components.PlusHost.main.pipeData

    End Function


    ' sync execution for secured operations
    'ICode
    <DoNotObfuscate()> _
    Function ExecuteEvent(ByVal code As String) As Collection(Of PSObject)
        ' Each public entry point sets pipeFlags before calling the shared worker, which reads the
        ' flags; _Execute does not reset them afterwards.
        PSP.Components.PlusHost.main.pipeFlags = CType(PSP.Components.PlusHost.main.EnumPipeFlags.ExecHiddenEvent, PSP.Components.PlusHost.main.EnumPipeFlags)
        Return _Execute(code)
    End Function

    'ICode
    'NOhistory
    <DoNotObfuscate()> _
    Function Execute(ByVal code As String) As Collection(Of PSObject)
        ' Hidden run whose results come back to the caller.
        PSP.Components.PlusHost.main.pipeFlags = CType(PSP.Components.PlusHost.main.EnumPipeFlags.ExecHidden, PSP.Components.PlusHost.main.EnumPipeFlags)
        Return _Execute(code)

    End Function

    <DoNotObfuscate()> _
    Function ExecuteUI(ByVal code As String) As Collection(Of PSObject)
        PSP.Components.PlusHost.main.pipeFlags = CType(PSP.Components.PlusHost.main.EnumPipeFlags.ExecHidden, PSP.Components.PlusHost.main.EnumPipeFlags)
        Return _ExecuteUI(code, Nothing)

    End Function

    <DoNotObfuscate()> _
    Function Execute(ByVal code As String, ByVal obj As PSObject) As Collection(Of PSObject)
        PSP.Components.PlusHost.main.pipeFlags = CType(PSP.Components.PlusHost.main.EnumPipeFlags.ExecHidden, PSP.Components.PlusHost.main.EnumPipeFlags)
        Return _Execute(code, obj)

    End Function

    'ICode
    Function ExecuteAsString(ByVal code As String) As String
        ' Asks the host for its output as a single string returned through pipeData.
        PSP.Components.PlusHost.main.pipeFlags = CType(PSP.Components.PlusHost.main.EnumPipeFlags.ExecAsString, PSP.Components.PlusHost.main.EnumPipeFlags)
        Return _ExecuteReturnString(code)

    End Function
    'ICode
    'NOhistory
    <DoNotObfuscate()> _
    Sub Execute(ByVal code As String, ByVal echo As Boolean)
        ' Runs publicly, with or without echo, and discards the returned collection.
        If echo Then
            PSP.Components.PlusHost.main.pipeFlags = CType(PSP.Components.PlusHost.main.EnumPipeFlags.ExecPublicly, PSP.Components.PlusHost.main.EnumPipeFlags)
        Else
            PSP.Components.PlusHost.main.pipeFlags = CType(PSP.Components.PlusHost.main.EnumPipeFlags.ExecPubliclyWithoutEcho, PSP.Components.PlusHost.main.EnumPipeFlags)
        End If


        _Execute(code)

    End Sub
    'ICode
    <DoNotObfuscate()> _
    Sub Execute(ByVal code As String, ByVal echo As Boolean, ByVal obj As PSObject)
        If echo Then
            PSP.Components.PlusHost.main.pipeFlags = CType(PSP.Components.PlusHost.main.EnumPipeFlags.ExecPublicly, PSP.Components.PlusHost.main.EnumPipeFlags)
        Else
            PSP.Components.PlusHost.main.pipeFlags = CType(PSP.Components.PlusHost.main.EnumPipeFlags.ExecPubliclyWithoutEcho, PSP.Components.PlusHost.main.EnumPipeFlags)
        End If


        _Execute(code, obj)

    End Sub

    ''' <summary>
    ''' False only while the engine is Busy; other non-prompt states still count as able to execute.
    ''' </summary>
    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> ReadOnly Property canExecute() As Boolean
        Get
            Return (PSP.Components.PlusHost.main.EngineState <> PSP.Components.PlusHost.main.EngineStateMode.Busy)
        End Get
    End Property

    ''' <summary>
    ''' Opens the snippet picker only at the prompt, only when snippets or snippet folders exist,
    ''' and only when no picker thread is still alive.
    ''' </summary>
    Sub InsertSnippet()
        If PSP.Components.PlusHost.main.EngineState = PSP.Components.PlusHost.main.EngineStateMode.InputLoop Then
            If Not GlobalVars._snippetRoot Is Nothing Then

                If GlobalVars._snippetRoot.CodeSnippets.Count > 0 OrElse GlobalVars._snippetRoot.ChildFolders.Count > 0 Then
                    If _snippetThread Is Nothing OrElse _snippetThread.IsAlive = False Then
                        ' The dialog runs on its own thread, so this call returns immediately.
                        _snippetThread = New Thread(AddressOf SelectSnippet)
                        _snippetThread.Start()
                    End If
                End If
            End If
        End If
    End Sub

    Sub RefreshSnippets()
        GlobalVars._snippetRoot.Refresh()
    End Sub
    Private _snippetThread As Thread

    'UI
    Sub SelectSnippet()
        Try
            Dim s As New SnippetSelector()
            PSP.Components.PlusHost.main._focusblock = True
            Dim code As String = ""

            With s
                Dim f As System.Drawing.Size = Native.GetCurrentFontSize

                Dim bufferInfo As Native.CONSOLE_SCREEN_BUFFER_INFO = GetBufferInfo()
                Dim hWnd As IntPtr = Native.GetConsoleWindow
                Dim rect = Native.GetWindowLocation(hWnd)

                ' Converts the cursor from buffer coordinates to window-relative ones and places
                ' the picker one row above.
                .SetPositionForConsole(rect, CShort(bufferInfo.CursorPosition.X - bufferInfo.WindowRect.Left), CShort(bufferInfo.CursorPosition.Y - bufferInfo.WindowRect.Top) - 1, f)

                .ShowDialog()
                code = .code
                .Close()
                .Dispose()
            End With
            If code <> "" Then
                ' Holding Alt or Ctrl when the picker closes runs the snippet through Execute
                ' without echo instead of typing it.
                Dim oldNewLine As Boolean = (Control.ModifierKeys And (Keys.Alt Or Keys.Control)) <> 0
                If oldNewLine Then
                    Me.Execute(code, False)
                Else
                    ' Pending console input is flushed so earlier keystrokes are not mixed into
                    ' the typed snippet.
                    Dim c As IntPtr = Native.GetStdHandle(Native.STD_INPUT_HANDLE)
                    Native.FlushConsoleInputBuffer(c)


                    Native.SendText(code)
                End If
            End If
            ' Raised after every picker session, including when nothing was chosen.
            RaiseEvent afterSnippetInsertion()

        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        End Try
    End Sub

    Private Function isVista() As Boolean
        ' Major version 6 or higher counts as true.
        Return (System.Environment.OSVersion.Version.Major >= 6)
    End Function

    ''' <summary>
    ''' Builds the runspace configuration with three start-up scripts, then blocks in
    ''' PSPlusHost.Start until the host ends; exceptions are logged and the worker completes
    ''' normally.
    ''' </summary>
    Private Sub WorkerThread1_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles WorkerThread1.DoWork
        Try


            Dim config As System.Management.Automation.Runspaces.RunspaceConfiguration = System.Management.Automation.Runspaces.RunspaceConfiguration.Create

            ' Defines edit-file: resolves the path, asks through $psplus.Confirm before opening
            ' several matches or creating a missing file, adds .ps1 when the name has no dot,
            ' creates an empty file, then opens each path through $psplus.OpenFile.
            Dim SetEngineObjects As New System.Management.Automation.Runspaces.ScriptConfigurationEntry("script1", "function edit-file([string]$path='newfile.ps1') {" & vbTab & _
                "$paths = @(resolve-path $path -ErrorAction ""SilentlyContinue""); if ($paths.count -gt 1) {if ($psplus.Confirm(""You are about to open the below files. Are you sure?"", ""Open multiple files"", $paths) -eq $FALSE) {break} } elseif ($paths.count -eq 0) {" & vbTab & _
                "if ($psplus.Confirm(""No files matched your request. Do you want to create a new file?"", ""Create New File"", $path) -eq $TRUE) {[Environment]::CurrentDirectory = (Get-Item (Get-Location)).FullName; trap { Write-Error $_.Exception.Message; continue} . {$path = [System.IO.Path]::GetFullPath($path); if (!($path.Contains("".""))) {$path += "".ps1""}; """" > $path; $paths = @($path) }} else {break}}; foreach ($path in $paths) { $psplus.OpenFile((get-item $path).FullName) }}")

            config.InitializationScripts.Append(SetEngineObjects)

            ' Replaces Start-Transcript and Stop-Transcript with functions that call the host
            ' console's own transcript methods.
            Dim SetEngineObjects2 As New System.Management.Automation.Runspaces.ScriptConfigurationEntry("script1", "function Start-Transcript([string]$Path="""", [switch]$append) {" & vbTab & _
                "$psplus.Console.StartTranscript($path, $append) }")
            config.InitializationScripts.Append(SetEngineObjects2)

            Dim SetEngineObjects3 As New System.Management.Automation.Runspaces.ScriptConfigurationEntry("script1", "function Stop-Transcript {$psplus.Console.StopTranscript() }")

            config.InitializationScripts.Append(SetEngineObjects3)

            Dim message As String = "PowerShellPlus (x86) " & GlobalVars._appVersion & " " & GlobalVars._appDesc & "+(C) 2014 Melretro, Inc., All Rights Reserved+"
            ' Each plus sign in the banner becomes a line break.
            message = message.Replace("+", vbCrLf)
            Dim result As Integer = PSP.Components.PlusHost.ConsoleHost.PSPlusHost.Start(config, message, _initObjects)
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        End Try
    End Sub


    ''' <summary>
    ''' Runs once the host has ended: allows a new Init, marks the exit as orderly so
    ''' PlusHost_Disposed skips its cleanup, then notifies listeners.
    ''' </summary>
    Private Sub WorkerThread1_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles WorkerThread1.RunWorkerCompleted
        Try
            _isRunning = False
            _exitClosing = True
            RaiseEvent afterHostClosed()
        Catch ex As Exception
            CLog.WriteLog("Error :" & ex.Message & vbCrLf & ex.Source & vbCrLf & ex.StackTrace)
        End Try
    End Sub
    Private _exitClosing As Boolean = False

    ''' <summary>
    ''' The watcher is stopped before ApplicationStarted rewrites its query and starts it again for
    ''' the next level.
    ''' </summary>
    Private Sub WMI_watcher_EventArrived(ByVal sender As Object, ByVal e As System.Management.EventArrivedEventArgs) Handles WMI_watcher.EventArrived

        Dim obj As System.Management.ManagementBaseObject = e.NewEvent
        Me.WMI_watcher.Stop()

        System.Windows.Forms.Application.DoEvents()
        Me.ApplicationStarted(obj)

    End Sub


    ''' <summary>
    ''' Stopped first for the same reason; ApplicationEnded restarts it aimed at the new top of the
    ''' stack.
    ''' </summary>
    Private Sub WMI_watcher_End_EventArrived(ByVal sender As Object, ByVal e As System.Management.EventArrivedEventArgs) Handles WMI_watcher_End.EventArrived
        Dim obj As System.Management.ManagementBaseObject = e.NewEvent
        Me.WMI_watcher_End.Stop()

        Me.ApplicationEnded(obj)
    End Sub

    Public Sub EndSession()
        PSPlusHost.SingletonInstance.ShouldEndSession = True
    End Sub

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> ReadOnly Property ExternalAppCount() As Integer
        Get
            Return _nativeApps.Count
        End Get
    End Property

    ''' <summary>
    ''' Kills the newest tracked process and prints which process is now in the foreground; it
    ''' expects at least one entry, because Item on an empty Collection throws. Example: with two
    ''' entries, the message names the remaining one by path and id.
    ''' </summary>
    Sub KillCurrentExternalApp()
        Dim xxx = Split(_nativeApps.Item(_nativeApps.Count), vbTab)
        Dim p As Process = Process.GetProcessById(CInt(xxx(0)))
        p.Kill()
        Dim newtext As String = "You returned to PowerShell"
        If _nativeApps.Count > 1 Then
            Dim xxx2 = Split(_nativeApps.Item(_nativeApps.Count - 1), vbTab)
            newtext = String.Format("You are now executing {0} (ID {1})", xxx2(1), xxx2(0))
        End If

        Console.WriteLine("[" & String.Format("Killed process {0}: {1}", xxx(0), Path.GetFileName(xxx(1))) & "]")

        Console.WriteLine("[" & newtext & "]")

    End Sub

    Private Function isProcessAlive(ByVal handle As Integer) As Boolean

        ' Win32_Process.Handle is the process id as text, so any returned row means the process
        ' still exists.
        Using searcher As ManagementObjectSearcher = New ManagementObjectSearcher("SELECT * FROM Win32_Process WHERE Handle = '" & handle & "'")
            Using col As ManagementObjectCollection = searcher.Get()

                Return Not (col.Count = 0)
            End Using
        End Using

    End Function

    ''' <summary>
    ''' Runs on dispose only if the host did not end normally: the session is asked to end, tracked
    ''' children that are still alive are killed after a warning, and a nested prompt is
    ''' interrupted.
    ''' </summary>
    Private Sub PlusHost_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed

        If Not _exitClosing Then
            Me.PSPlusHost.SingletonInstance.ShouldEndSession = True
            If _nativeApps.Count > 0 Then
                WMI_watcher.Stop()
                WMI_watcher_End.Stop()
                Dim xxx As String()
                ' Goes from the newest tracked process to the oldest, so children are handled
                ' before their parents.
                For i As Int32 = _nativeApps.Count To 1 Step -1
                    xxx = Split(_nativeApps.Item(i), vbTab)
                    If Me.isProcessAlive(CInt(xxx(0))) Then
                        DevComponents.DotNetBar.MessageBoxEx.Show("You launched process """ & xxx(1) & """" & vbCrLf & "This process is still running and blocking the exit." & vbCrLf & "Process will be killed now automatically for you.", "Host Disposed", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Try
                            Dim p = Process.GetProcessById(CInt(xxx(0)))
                            p.Kill()
                        Catch

                        End Try

                    End If

                Next
            End If

            ' Above nesting level 1, Ctrl+C followed by Enter closes the nested prompt.
            If PSP.Components.PlusHost.main.nestLevel > 1 Then
                CtrlC()
                'close any open intellimode nested prompt
                Native.SendChar(vbCr)
            End If


        End If

    End Sub

    Sub ExitNestedPrompt()
        PSPlusHost.ExitNestedPrompt()
    End Sub


    <DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> ReadOnly Property NestLevel() As Integer
        Get
            Return PSP.Components.PlusHost.main.nestLevel
        End Get
    End Property

    Function GetMatchGenerator() As MatchSetGenerator


        ' Returns a new generator on each call.
        Return New MatchSetGenerator

    End Function

End Class
