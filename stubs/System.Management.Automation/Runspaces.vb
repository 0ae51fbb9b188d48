' Stand-in for the PowerShell engine (System.Management.Automation.Runspaces): a runspace is one
' long-lived pwsh process; its pipelines run there, so variables, functions, modules and the
' current location persist between calls.
Imports System.Management.Automation.Host
Imports System.Threading

Namespace System.Management.Automation.Runspaces

    ''' <summary>
    ''' The engine's RunspaceState also has Disconnecting (6), Disconnected (7) and Connecting (8),
    ''' which this stub leaves out.
    ''' </summary>
    Public Enum RunspaceState
        BeforeOpen = 0
        Opening = 1
        Opened = 2
        Closed = 3
        Closing = 4
        Broken = 5
    End Enum

    Public NotInheritable Class RunspaceStateInfo
        Friend Sub New(ByVal state As RunspaceState, ByVal reason As Exception)
            Me.State = state
            Me.Reason = reason
        End Sub
        ''' <summary>
        ''' State and Reason can be set from outside here, but in the engine both are read-only.
        ''' </summary>
        Public Property State() As RunspaceState
        Public Property Reason() As Exception
        Public Overrides Function ToString() As String
            Return State.ToString()
        End Function
    End Class

    Public Enum PipelineState
        NotStarted = 0
        Running = 1
        Stopping = 2
        Stopped = 3
        Completed = 4
        Failed = 5
        Disconnected = 6
    End Enum

    Public NotInheritable Class PipelineStateInfo
        Friend Sub New(ByVal state As PipelineState, ByVal reason As Exception)
            Me.State = state
            Me.Reason = reason
        End Sub
        ''' <summary>
        ''' As with RunspaceStateInfo, these are settable here, but in the engine both are
        ''' read-only.
        ''' </summary>
        Public Property State() As PipelineState
        Public Property Reason() As Exception
        Public Overrides Function ToString() As String
            Return State.ToString()
        End Function
    End Class

    Public NotInheritable Class PipelineStateEventArgs
        Inherits EventArgs
        Friend Sub New(ByVal info As PipelineStateInfo)
            PipelineStateInfo = info
        End Sub
        Public Property PipelineStateInfo() As PipelineStateInfo
    End Class

    <Flags()> Public Enum PipelineResultTypes
        None = 0
        Output = 1
        [Error] = 2
        Warning = 3
        Verbose = 4
        Debug = 5
        Information = 6
        All = 7
        Null = 8
    End Enum

    ''' <summary>A snap-in could not be added.</summary>
    Public Class PSSnapInException
        Inherits RuntimeException
        Public Sub New()
            MyBase.New()
        End Sub
        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub
    End Class

    ''' <summary>One script that runs when a runspace opens.</summary>
    Public NotInheritable Class ScriptConfigurationEntry
        Public Sub New(ByVal name As String, ByVal definition As String)
            Me.Name = name
            Me.Definition = definition
        End Sub
        Public Property Name() As String
        Public Property Definition() As String
    End Class

    Public NotInheritable Class RunspaceConfigurationEntryCollection(Of T)
        Implements IEnumerable(Of T)
        Private _items As New List(Of T)
        Friend Sub New()
        End Sub
        Public Sub Append(ByVal item As T)
            _items.Add(item)
        End Sub
        Public Function GetEnumerator() As IEnumerator(Of T) Implements IEnumerable(Of T).GetEnumerator
            Return _items.GetEnumerator()
        End Function
        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _items.GetEnumerator()
        End Function
    End Class

    ''' <summary>What a new runspace starts with: here the scripts it runs when it opens.</summary>
    Public Class RunspaceConfiguration
        Private _scripts As New RunspaceConfigurationEntryCollection(Of ScriptConfigurationEntry)
        Protected Sub New()
        End Sub
        Public Shared Function Create() As RunspaceConfiguration
            Return New RunspaceConfiguration()
        End Function
        Public ReadOnly Property InitializationScripts() As RunspaceConfigurationEntryCollection(Of ScriptConfigurationEntry)
            Get
                Return _scripts
            End Get
        End Property
        ''' <summary>pwsh has no snap-ins, so adding one fails as it does for a snap-in that is not installed.</summary>
        Public Function AddPSSnapIn(ByVal name As String, ByRef warning As PSSnapInException) As PSSnapInInfo
            Throw New PSSnapInException("The Windows PowerShell snap-in '" & name & "' is not installed on this computer.")
        End Function
    End Class

    Public NotInheritable Class RunspaceFactory
        Private Sub New()
        End Sub
        Public Shared Function CreateRunspace() As Runspace
            ' Without a host, the runspace here has none (Host is Nothing), so plain text that
            ' pwsh prints is dropped. The engine's CreateRunspace() gives such a runspace a
            ' default host instead.
            Return New Runspace(Nothing, RunspaceConfiguration.Create())
        End Function
        Public Shared Function CreateRunspace(ByVal host As PSHost) As Runspace
            Return New Runspace(host, RunspaceConfiguration.Create())
        End Function
        Public Shared Function CreateRunspace(ByVal runspaceConfiguration As RunspaceConfiguration) As Runspace
            Return New Runspace(Nothing, runspaceConfiguration)
        End Function
        Public Shared Function CreateRunspace(ByVal host As PSHost, ByVal runspaceConfiguration As RunspaceConfiguration) As Runspace
            Return New Runspace(host, runspaceConfiguration)
        End Function
    End Class

    ''' <summary>Reads and sets variables of the runspace's pwsh session.</summary>
    Public Class SessionStateProxy
        Private _runspace As Runspace
        Friend Sub New(ByVal runspace As Runspace)
            _runspace = runspace
        End Sub
        Public Function GetVariable(ByVal name As String) As Object
            Return _runspace.Session.GetVariable(name)
        End Function
        Public Sub SetVariable(ByVal name As String, ByVal value As Object)
            _runspace.Session.SetVariable(name, value)
        End Sub
    End Class

    ''' <summary>
    ''' A runspace: one pwsh process that lives from Open to Close. The host given at creation
    ''' receives everything the scripts write to the host, and answers their prompts.
    ''' </summary>
    Public Class Runspace
        Implements IDisposable

        <ThreadStatic()> Private Shared _default As Runspace
        Private _host As PSHost
        Private _config As RunspaceConfiguration
        Private _state As New RunspaceStateInfo(RunspaceState.BeforeOpen, Nothing)
        Private _session As PwshSession
        Private _proxy As SessionStateProxy
        Private _debugger As New Debugger()

        Friend Sub New(ByVal host As PSHost, ByVal config As RunspaceConfiguration)
            _host = host
            _config = config
            _proxy = New SessionStateProxy(Me)
        End Sub

        Public Shared Property DefaultRunspace() As Runspace
            Get
                Return _default
            End Get
            Set(ByVal value As Runspace)
                _default = value
            End Set
        End Property

        Public ReadOnly Property RunspaceConfiguration() As RunspaceConfiguration
            Get
                Return _config
            End Get
        End Property

        Public ReadOnly Property RunspaceStateInfo() As RunspaceStateInfo
            Get
                Return _state
            End Get
        End Property

        Public ReadOnly Property SessionStateProxy() As SessionStateProxy
            Get
                Return _proxy
            End Get
        End Property

        Public ReadOnly Property Debugger() As Debugger
            Get
                Return _debugger
            End Get
        End Property

        Friend ReadOnly Property Host() As PSHost
            Get
                Return _host
            End Get
        End Property

        Friend ReadOnly Property Session() As PwshSession
            Get
                If _session Is Nothing Then Throw New InvalidRunspaceStateException("The runspace is not opened. Current state of runspace is '" & _state.State.ToString() & "'.")
                Return _session
            End Get
        End Property

        ''' <summary>Starts pwsh and runs the configuration's initialization scripts in it.</summary>
        Public Sub Open()
            If _state.State <> RunspaceState.BeforeOpen Then Throw New InvalidRunspaceStateException("The runspace state is not valid for this operation: " & _state.State.ToString())
            _state = New RunspaceStateInfo(RunspaceState.Opening, Nothing)
            Try
                _session = New PwshSession(Me)
                _session.Start()
                For Each entry As ScriptConfigurationEntry In _config.InitializationScripts
                    Dim p As Pipeline = CreatePipeline(entry.Definition)
                    p.Invoke()
                Next
                _state = New RunspaceStateInfo(RunspaceState.Opened, Nothing)
            Catch ex As Exception
                _state = New RunspaceStateInfo(RunspaceState.Broken, ex)
                Throw
            End Try
        End Sub

        Public Sub Close()
            If _session IsNot Nothing AndAlso _remoteId = 0 Then
                _state = New RunspaceStateInfo(RunspaceState.Closing, Nothing)
                _session.Close()
                _session = Nothing
            End If
            _state = New RunspaceStateInfo(RunspaceState.Closed, Nothing)
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Close()
        End Sub

        Public Function CreatePipeline() As Pipeline
            Return New Pipeline(Me, False, False)
        End Function

        Public Function CreatePipeline(ByVal command As String) As Pipeline
            Return CreatePipeline(command, False)
        End Function

        Public Function CreatePipeline(ByVal command As String, ByVal addToHistory As Boolean) As Pipeline
            Dim p As New Pipeline(Me, False, addToHistory)
            If command IsNot Nothing Then p.Commands.AddScript(command)
            Return p
        End Function

        Public Function CreateNestedPipeline() As Pipeline
            Return New Pipeline(Me, True, False)
        End Function

        Public Function CreateNestedPipeline(ByVal command As String, ByVal addToHistory As Boolean) As Pipeline
            Dim p As New Pipeline(Me, True, addToHistory)
            If command IsNot Nothing Then p.Commands.AddScript(command)
            Return p
        End Function
    End Class

    ''' <summary>
    ''' The engine's InvalidRunspaceStateException also carries CurrentState and ExpectedState, but
    ''' here only the message tells the state.
    ''' </summary>
    Public Class InvalidRunspaceStateException
        Inherits SystemException
        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub
    End Class

    ''' <summary>A parameter of a command: a name and a value, or a bare value.</summary>
    Public NotInheritable Class CommandParameter
        Public Sub New(ByVal name As String)
            Me.Name = name
        End Sub
        Public Sub New(ByVal name As String, ByVal value As Object)
            Me.Name = name
            Me.Value = value
            _hasValue = True
        End Sub
        Friend _hasValue As Boolean
        Public Property Name() As String
        Public Property Value() As Object
    End Class

    Public NotInheritable Class CommandParameterCollection
        Inherits Collection(Of CommandParameter)
        Public Overloads Sub Add(ByVal name As String)
            Add(New CommandParameter(name))
        End Sub
        Public Overloads Sub Add(ByVal name As String, ByVal value As Object)
            Add(New CommandParameter(name, value))
        End Sub
    End Class

    ''' <summary>One command of a pipeline: a command name or script text, with parameters.</summary>
    Public NotInheritable Class Command
        Private _parameters As New CommandParameterCollection
        Friend _mergeError As Boolean

        Public Sub New(ByVal command As String)
            Me.New(command, False, False)
        End Sub
        Public Sub New(ByVal command As String, ByVal isScript As Boolean)
            Me.New(command, isScript, Not isScript)
        End Sub
        Public Sub New(ByVal command As String, ByVal isScript As Boolean, ByVal useLocalScope As Boolean)
            CommandText = command
            Me.IsScript = isScript
            Me.UseLocalScope = useLocalScope
        End Sub

        Public Property CommandText() As String
        Public Property IsScript() As Boolean
        Public Property UseLocalScope() As Boolean

        Public ReadOnly Property Parameters() As CommandParameterCollection
            Get
                Return _parameters
            End Get
        End Property

        ''' <summary>Only errors into output is supported, as in the engine for the one stream it merges.</summary>
        Public Sub MergeMyResults(ByVal myResult As PipelineResultTypes, ByVal toResult As PipelineResultTypes)
            If myResult = PipelineResultTypes.Error AndAlso toResult = PipelineResultTypes.Output Then
                _mergeError = True
            ElseIf myResult = PipelineResultTypes.None Then
                _mergeError = False
            Else
                Throw New ArgumentException("Only the error stream can be merged into the output.")
            End If
        End Sub

        Public Overrides Function ToString() As String
            Return CommandText
        End Function
    End Class

    Public NotInheritable Class CommandCollection
        Inherits Collection(Of Command)
        Public Overloads Sub Add(ByVal command As String)
            Add(New Command(command))
        End Sub
        Public Sub AddScript(ByVal scriptContents As String)
            Add(New Command(scriptContents, True, False))
        End Sub
        Public Sub AddScript(ByVal scriptContents As String, ByVal useLocalScope As Boolean)
            Add(New Command(scriptContents, True, useLocalScope))
        End Sub
    End Class

    ''' <summary>Objects a pipeline produces, read while it runs or after it ends.</summary>
    Public MustInherit Class PipelineReader(Of T)
        Public Event DataReady As EventHandler
        Protected Sub OnDataReady()
            RaiseEvent DataReady(Me, EventArgs.Empty)
        End Sub
        ''' <summary>
        ''' Only NonBlockingRead is given here. The engine's reader also offers Read, Read with a
        ''' count, Peek, ReadToEnd, Count, EndOfPipeline, IsOpen and a WaitHandle, and it has a
        ''' NonBlockingRead that takes a maximum count.
        ''' </summary>
        Public MustOverride Function NonBlockingRead() As Collection(Of T)
    End Class

    Friend NotInheritable Class ObjectReader(Of T)
        Inherits PipelineReader(Of T)
        Private _items As New Queue(Of T)
        Private _closed As Boolean
        Private _lock As New Object

        Friend Sub Add(ByVal item As T)
            SyncLock _lock
                _items.Enqueue(item)
                Monitor.PulseAll(_lock)
            End SyncLock
            OnDataReady()
        End Sub

        Friend Sub Close()
            SyncLock _lock
                _closed = True
                Monitor.PulseAll(_lock)
            End SyncLock
            OnDataReady()
        End Sub

        Public Overrides Function NonBlockingRead() As Collection(Of T)
            Dim result As New Collection(Of T)
            SyncLock _lock
                Do While _items.Count > 0
                    result.Add(_items.Dequeue())
                Loop
            End SyncLock
            Return result
        End Function

    End Class

    ''' <summary>Input objects for a pipeline; they are handed to pwsh when the input is closed.</summary>
    Public MustInherit Class PipelineWriter
        Public MustOverride Function Write(ByVal obj As Object) As Integer
        Public MustOverride Sub Close()
    End Class

    Friend NotInheritable Class ObjectWriter
        Inherits PipelineWriter
        Friend ReadOnly Items As New List(Of Object)
        Friend ReadOnly Closed As New ManualResetEvent(False)
        Private _isOpen As Boolean = True

        Public Overrides Function Write(ByVal obj As Object) As Integer
            SyncLock Items
                If Not _isOpen Then Throw New PipelineClosedException()
                Items.Add(obj)
            End SyncLock
            Return 1
        End Function

        Public Overrides Sub Close()
            SyncLock Items
                _isOpen = False
            End SyncLock
            Closed.Set()
        End Sub
    End Class

    ''' <summary>
    ''' A pipeline of commands run in the runspace's pwsh process. Output objects come back as
    ''' PSObjects; errors go to Error (or into the output when merged); host output reaches the
    ''' runspace's host.
    ''' </summary>
    Public Class Pipeline
        Implements IDisposable

        Private _runspace As Runspace
        Private _nested As Boolean
        Private _addToHistory As Boolean
        Private _commands As New CommandCollection
        Private _input As New ObjectWriter
        Private _output As New ObjectReader(Of PSObject)
        Private _error As New ObjectReader(Of Object)
        Private _state As New PipelineStateInfo(PipelineState.NotStarted, Nothing)
        Private _id As Integer
        Private _done As New ManualResetEvent(False)

        Public Event StateChanged As EventHandler(Of PipelineStateEventArgs)

        Friend Sub New(ByVal runspace As Runspace, ByVal nested As Boolean, ByVal addToHistory As Boolean)
            _runspace = runspace
            _nested = nested
            _addToHistory = addToHistory
        End Sub

        Friend ReadOnly Property Runspace() As Runspace
            Get
                Return _runspace
            End Get
        End Property

        Public ReadOnly Property Commands() As CommandCollection
            Get
                Return _commands
            End Get
        End Property

        Public ReadOnly Property Input() As PipelineWriter
            Get
                Return _input
            End Get
        End Property

        Public ReadOnly Property Output() As PipelineReader(Of PSObject)
            Get
                Return _output
            End Get
        End Property

        Public ReadOnly Property [Error]() As PipelineReader(Of Object)
            Get
                Return _error
            End Get
        End Property

        Public ReadOnly Property PipelineStateInfo() As PipelineStateInfo
            Get
                Return _state
            End Get
        End Property

        Friend ReadOnly Property AddToHistory() As Boolean
            Get
                Return _addToHistory
            End Get
        End Property

        Friend Sub SetState(ByVal state As PipelineState, ByVal reason As Exception)
            _state = New PipelineStateInfo(state, reason)
            If state = PipelineState.Completed OrElse state = PipelineState.Failed OrElse state = PipelineState.Stopped Then
                _output.Close()
                _error.Close()
            End If
            RaiseEvent StateChanged(Me, New PipelineStateEventArgs(_state))
        End Sub

        Friend Sub AddOutput(ByVal obj As PSObject)
            _output.Add(obj)
        End Sub

        Friend Sub AddError(ByVal obj As Object)
            _error.Add(obj)
        End Sub

        ''' <summary>Runs the pipeline and waits for it; a terminating error is thrown.</summary>
        Public Function Invoke() As Collection(Of PSObject)
            Return Invoke(Nothing)
        End Function

        Public Function Invoke(ByVal input As IEnumerable) As Collection(Of PSObject)
            ' Invoking a pipeline a second time, here or through InvokeAsync, throws
            ' InvalidOperationException in this stub. The engine throws
            ' InvalidPipelineStateException, which does not derive from InvalidOperationException.
            If _state.State <> PipelineState.NotStarted Then Throw New InvalidOperationException("The pipeline has already been invoked.")
            If input IsNot Nothing Then
                For Each o As Object In input
                    _input.Write(o)
                Next
            End If
            _input.Close()
            Run()
            If _state.State = PipelineState.Failed AndAlso _state.Reason IsNot Nothing Then Throw _state.Reason
            If _state.State = PipelineState.Stopped Then Throw New PipelineStoppedException()
            Return _output.NonBlockingRead()
        End Function

        ''' <summary>Starts the pipeline on a background thread; it begins once the input is closed.</summary>
        Public Sub InvokeAsync()
            If _state.State <> PipelineState.NotStarted Then Throw New InvalidOperationException("The pipeline has already been invoked.")
            SetState(PipelineState.Running, Nothing)
            Dim t As New Thread(Sub()
                                    ' Nothing runs here until the input is closed, whereas the
                                    ' engine starts the pipeline at once and feeds it each input
                                    ' object as it is written.
                                    _input.Closed.WaitOne()
                                    Run()
                                End Sub)
            t.IsBackground = True
            t.Start()
        End Sub

        Private Sub Run()
            Try
                _runspace.Session.Run(Me, _commands, _input.Items, _nested, _addToHistory)
            Catch ex As Exception
                If _state.State <> PipelineState.Failed AndAlso _state.State <> PipelineState.Stopped AndAlso _state.State <> PipelineState.Completed Then SetState(PipelineState.Failed, ex)
            Finally
                _done.Set()
            End Try
        End Sub

        Friend ReadOnly StateLock As New Object()
        Friend Sent As Boolean

        Friend Property RequestId() As Integer
            Get
                Return _id
            End Get
            Set(ByVal value As Integer)
                _id = value
            End Set
        End Property

        ''' <summary>Stops the running pipeline in pwsh and waits until it has ended.</summary>
        Public Sub [Stop]()
            StopAsync()
            If _state.State <> PipelineState.NotStarted Then _done.WaitOne()
        End Sub

        Public Sub StopAsync()
            If _state.State = PipelineState.NotStarted Then
                SetState(PipelineState.Stopped, Nothing)
                _done.Set()
                Return
            End If
            SyncLock StateLock
                If _state.State <> PipelineState.Running Then Return
                If Not Sent Then
                    ' Not handed to pwsh yet (an async pipeline waiting for its input): it never runs.
                    SetState(PipelineState.Stopped, Nothing)
                    _done.Set()
                    Return
                End If
                SetState(PipelineState.Stopping, Nothing)
            End SyncLock
            _runspace.Session.StopRequest(Me)
        End Sub

        ''' <summary>
        ''' Dispose does nothing here, so a running pipeline goes on and its wait handles stay open.
        ''' The engine's pipeline releases its resources on Dispose.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class
End Namespace
