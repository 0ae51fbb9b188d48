' Part of the stand-in for the PowerShell engine: this small library is loaded into pwsh and runs
' there. It keeps one runspace for the whole pwsh process, runs the pipelines the stand-in sends,
' sends back output, errors and every host call, and lets pwsh's debugger stop and resume. Native
' programs read the lines typed in the program's console as their standard input.
Option Strict On
Imports System.Collections.Concurrent
Imports System.Collections.ObjectModel
Imports System.IO
Imports System.IO.Pipes
Imports System.Management.Automation
Imports System.Management.Automation.Host
Imports System.Management.Automation.Runspaces
Imports System.Runtime.CompilerServices
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Threading
Imports System.Xml.Linq
Imports PspWire

Namespace PspPwshBridge

    Public NotInheritable Class Bridge
        Private Sub New()
        End Sub

        Private Shared _out As StreamWriter
        Private Shared ReadOnly _writeLock As New Object()
        Private Shared ReadOnly _inbox As New BlockingCollection(Of XElement)()
        Private Shared ReadOnly _running As New ConcurrentDictionary(Of Integer, PowerShell)()
        Private Shared ReadOnly _current As New Stack(Of Integer)()
        Private Shared ReadOnly _proxies As New ConditionalWeakTable(Of Object, Object)()
        Private Shared _rs As Runspace
        Private Shared _host As BridgeHost
        Private Shared _nextCall As Integer
        Private Shared _stdin As AnonymousPipeServerStream

        <DllImport("libc", SetLastError:=True)>
        Private Shared Function dup2(ByVal oldfd As Integer, ByVal newfd As Integer) As Integer
        End Function

        ''' <summary>Entry point, called from pwsh: serves requests read from standard input until it closes.</summary>
        Public Shared Sub Run()
            Dim reader As New StreamReader(Console.OpenStandardInput(), New UTF8Encoding(False))
            ' The wire is read from a duplicate of standard input. Descriptor 0 becomes a pipe of
            ' its own: native programs inherit it, and the lines typed in the program's console
            ' while they run ("stdin" messages) are written to it.
            _stdin = New AnonymousPipeServerStream(PipeDirection.Out, HandleInheritability.Inheritable)
            dup2(_stdin.ClientSafePipeHandle.DangerousGetHandle().ToInt32(), 0)
            _stdin.DisposeLocalCopyOfClientHandle()
            _out = New StreamWriter(Console.OpenStandardOutput(), New UTF8Encoding(False))
            _out.AutoFlush = True
            ' Standard output is the wire: console writes of scripts must not reach it.
            Console.SetOut(TextWriter.Null)
            Dim hello As XElement = Wire.Parse(reader.ReadLine())
            Dim executor As New Thread(Sub() Execute(hello))
            executor.IsBackground = True
            executor.Start()
            Do
                Dim line As String = reader.ReadLine()
                If line Is Nothing Then Exit Do
                Dim m As XElement = Wire.Parse(line)
                If m Is Nothing Then Continue Do
                Dim kind As String = CStr(m.Attribute("k"))
                If kind = "close" Then Exit Do
                If kind = "stdin" Then
                    Dim bytes As Byte() = New UTF8Encoding(False).GetBytes(m.Value)
                    _stdin.Write(bytes, 0, bytes.Length)
                    _stdin.Flush()
                    Continue Do
                End If
                If kind = "stop" Then
                    Dim ps As PowerShell = Nothing
                    If _running.TryGetValue(CInt(m.Attribute("id")), ps) Then ps.BeginStop(Nothing, Nothing)
                End If
                _inbox.Add(m)
            Loop
            ' The program has ended or closed this runspace: pwsh ends here. On its own way out it
            ' would close the runspace and wait for a pipeline that may never end.
            Environment.Exit(0)
        End Sub

        Private Shared Sub Execute(ByVal hello As XElement)
            Dim host As New BridgeHost(hello)
            _host = host
            Dim iss As InitialSessionState = InitialSessionState.CreateDefault()
            ' Clear-Host as the Windows engine has it, through the host's RawUI (pwsh's own writes the
            ' clear program's output to the console).
            iss.Commands.Remove("Clear-Host", GetType(SessionStateFunctionEntry))
            iss.Commands.Add(New SessionStateFunctionEntry("Clear-Host", "$RawUI = $Host.UI.RawUI; $RawUI.CursorPosition = @{X=0;Y=0}; $RawUI.SetBufferContents(@{Top = -1; Bottom = -1; Right = -1; Left = -1}, @{Character = ' '; ForegroundColor = $RawUI.ForegroundColor; BackgroundColor = $RawUI.BackgroundColor})"))
            ' Get-PSSnapin, which pwsh lacks: the snap-ins the engine's loaded cmdlets come from, but
            ' for those pwsh has as modules (as Windows PowerShell lists Microsoft.PowerShell.Core
            ' only); none is registered.
            iss.Commands.Add(New SessionStateFunctionEntry("Get-PSSnapin", "param([Parameter(Position = 0)][string[]]$Name = '*', [switch]$Registered) if (-not $Registered) { Get-Command -CommandType Cmdlet -ListImported | ForEach-Object PSSnapIn | Sort-Object Name -Unique | Where-Object { $n = $_.Name; -not (Get-Module -ListAvailable $n) -and ($Name | Where-Object { $n -like $_ }) } }"))
            Dim remotingFunctions As String = Remoting.FunctionsScript(iss)
            _rs = RunspaceFactory.CreateRunspace(host, iss)
            _rs.ThreadOptions = PSThreadOptions.UseCurrentThread
            _rs.Open()
            Using ps As PowerShell = PowerShell.Create()
                ps.Runspace = _rs
                ps.AddScript(remotingFunctions).Invoke()
            End Using
            Runspace.DefaultRunspace = _rs
            AddHandler _rs.Debugger.DebuggerStop, AddressOf OnDebuggerStop
            AddHandler _rs.Debugger.BreakpointUpdated, AddressOf OnBreakpointUpdated
            Send(Wire.Msg("ready", 0))
            Do
                Dim m As XElement = _inbox.Take()
                If CStr(m.Attribute("k")) = "run" Then RunPipeline(m, False)
            Loop
        End Sub

        Friend Shared Sub Send(ByVal message As XElement)
            Dim line As String = Wire.Format(message)
            SyncLock _writeLock
                _out.WriteLine(line)
            End SyncLock
        End Sub

        Friend Shared ReadOnly Property CurrentId() As Integer
            Get
                SyncLock _current
                    If _current.Count = 0 Then Return 0
                    Return _current.Peek()
                End SyncLock
            End Get
        End Property

        ''' <summary>Runs one requested pipeline; nested ones run inside the pipeline that is waiting for the program.</summary>
        Private Shared Sub RunPipeline(ByVal m As XElement, ByVal nested As Boolean)
            Dim id As Integer = CInt(m.Attribute("id"))
            Dim ps As PowerShell
            Dim settings As New PSInvocationSettings()
            If m.Attribute("rs") IsNot Nothing Then
                ' A pipeline of a remote session the host entered: its host calls come to this host.
                ps = PowerShell.Create()
                ps.Runspace = Remoting.PushedRunspace(CInt(m.Attribute("rs")))
                settings.Host = _host
            ElseIf nested Then
                ps = PowerShell.Create(RunspaceMode.CurrentRunspace)
            Else
                ps = PowerShell.Create()
                ps.Runspace = _rs
            End If
            settings.AddToHistory = CStr(m.Attribute("hist")) = "1"
            For Each c As XElement In m.Elements("cmd")
                Dim cmd As New Command(CStr(c.Element("text")), CStr(c.Attribute("script")) = "1", CStr(c.Attribute("local")) = "1")
                For Each prm As XElement In c.Elements("prm")
                    If prm.HasElements Then
                        cmd.Parameters.Add(CStr(prm.Attribute("n")), FromNode(prm.Elements().First()))
                    Else
                        cmd.Parameters.Add(New CommandParameter(CStr(prm.Attribute("n"))))
                    End If
                Next
                If CStr(c.Attribute("merge")) = "1" Then cmd.MergeMyResults(PipelineResultTypes.Error, PipelineResultTypes.Output)
                ps.Commands.AddCommand(cmd)
            Next
            Dim input As New PSDataCollection(Of Object)()
            Dim inputNode As XElement = m.Element("in")
            If inputNode IsNot Nothing Then
                For Each n As XElement In inputNode.Elements()
                    input.Add(FromNode(n))
                Next
            End If
            input.Complete()
            Dim output As New PSDataCollection(Of PSObject)()
            ' An object written by another thread of this runspace (a provider's worker, while the
            ' pipeline waits for it) is sent once the pipeline has returned: its script properties
            ' would run on the pipeline's thread, and the worker would wait for it for ever. (A remote
            ' session's pipeline writes from threads of its own: its objects go as they come.)
            Dim pipelineThread As Thread = If(m.Attribute("rs") Is Nothing, Thread.CurrentThread, Nothing)
            Dim later As New ConcurrentQueue(Of Action)()
            Dim sendItem As Action(Of String, Object, Integer) = Nothing
            sendItem = Sub(kind, item, depth)
                           If pipelineThread IsNot Nothing AndAlso Thread.CurrentThread IsNot pipelineThread Then
                               later.Enqueue(Sub() sendItem(kind, item, depth))
                               Return
                           End If
                           Dim msg As XElement = Wire.Msg(kind, id)
                           msg.Add(ToNode(item, depth, 0))
                           Send(msg)
                       End Sub
            AddHandler output.DataAdded, Sub(sender, e) sendItem("out", output(e.Index), 1)
            AddHandler ps.Streams.Error.DataAdded, Sub(sender, e) sendItem("err", ps.Streams.Error(e.Index), 2)
            Dim done As XElement = Wire.Msg("done", id)
            SyncLock _current
                _current.Push(id)
            End SyncLock
            _running(id) = ps
            Try
                ps.Invoke(Of Object, PSObject)(input, output, settings)
                done.Add(New XAttribute("st", If(ps.InvocationStateInfo.State = PSInvocationState.Stopped, "Stopped", "Completed")))
            Catch ex As PipelineStoppedException
                done.Add(New XAttribute("st", "Stopped"))
            Catch ex As Exception
                done.Add(New XAttribute("st", "Failed"))
                done.Add(ToNode(ex, 2, 0))
            Finally
                Dim gone As PowerShell = Nothing
                _running.TryRemove(id, gone)
                SyncLock _current
                    _current.Pop()
                End SyncLock
                ps.Dispose()
                If Not nested Then Remoting.CloseLeft()
            End Try
            For Each deferred As Action In later
                deferred()
            Next
            Send(done)
        End Sub

        ''' <summary>
        ''' Waits for the program's answer to a call. Meanwhile pipelines the program runs are
        ''' executed here, nested in the waiting pipeline, as a host's nested prompt does.
        ''' </summary>
        Friend Shared Function WaitFor(ByVal kind As String, ByVal key As String, ByVal value As Integer) As XElement
            Do
                Dim m As XElement = _inbox.Take()
                Dim k As String = CStr(m.Attribute("k"))
                If k = kind AndAlso CInt(m.Attribute(key)) = value Then Return m
                If k = "run" Then RunPipeline(m, True)
            Loop
        End Function

        ''' <summary>Calls a member of the program's host (or of a program object) and returns the answer node.</summary>
        Friend Shared Function CallProgram(ByVal kind As String, ByVal attrs As XAttribute(), ByVal args As IEnumerable(Of XElement), ByVal wantReply As Boolean) As XElement
            Dim c As Integer = Interlocked.Increment(_nextCall)
            Dim msg As XElement = Wire.Msg(kind, CurrentId)
            msg.Add(New XAttribute("c", c))
            If Not wantReply Then msg.Add(New XAttribute("noreply", "1"))
            msg.Add(attrs)
            If args IsNot Nothing Then msg.Add(args)
            Send(msg)
            If Not wantReply Then Return Nothing
            Dim reply As XElement = WaitFor("reply", "c", c)
            If reply.Attribute("err") IsNot Nothing Then Throw New HostException(CStr(reply.Attribute("err")))
            Return reply.Elements().FirstOrDefault()
        End Function

#Region "Debugger"
        Private Shared Sub OnDebuggerStop(ByVal sender As Object, ByVal e As DebuggerStopEventArgs)
            Dim msg As XElement = Wire.Msg("dbgstop", CurrentId)
            msg.Add(New XElement("inv", ToNode(e.InvocationInfo, 1, 0)))
            For Each bp As Breakpoint In e.Breakpoints
                msg.Add(New XElement("bp", ToNode(bp, 1, 0)))
            Next
            Send(msg)
            Dim answer As XElement = WaitFor("resume", "id", CurrentId)
            e.ResumeAction = CType([Enum].Parse(GetType(DebuggerResumeAction), CStr(answer.Attribute("a"))), DebuggerResumeAction)
        End Sub

        Private Shared Sub OnBreakpointUpdated(ByVal sender As Object, ByVal e As BreakpointUpdatedEventArgs)
            Dim msg As XElement = Wire.Msg("bpupd", CurrentId)
            msg.Add(New XAttribute("u", e.UpdateType.ToString()))
            msg.Add(ToNode(e.Breakpoint, 1, 0))
            Send(msg)
        End Sub
#End Region

#Region "Program objects set as variables"
        ''' <summary>A program object stands in pwsh as an object whose members call back into the program.</summary>
        Private Shared Function MakeProxy(ByVal node As XElement) As PSObject
            Dim h As Integer = CInt(node.Attribute("id"))
            Dim pso As New PSObject()
            pso.TypeNames.Insert(0, CStr(node.Attribute("type")))
            For Each p As XElement In node.Elements("pn")
                Dim name As String = p.Value.Replace("'", "''")
                pso.Properties.Add(New PSScriptProperty(p.Value,
                    If(p.Attribute("writeonly") IsNot Nothing, Nothing, ScriptBlock.Create(String.Format("[PspPwshBridge.Bridge]::ProxyGet({0},'{1}')", h, name))),
                    ScriptBlock.Create(String.Format("param($value) [PspPwshBridge.Bridge]::ProxySet({0},'{1}',$value)", h, name))))
            Next
            For Each p As XElement In node.Elements("mn")
                Dim name As String = p.Value.Replace("'", "''")
                pso.Methods.Add(New PSScriptMethod(p.Value, ScriptBlock.Create(String.Format("[PspPwshBridge.Bridge]::ProxyCall({0},'{1}',$args)", h, name))))
            Next
            _proxies.Add(pso, h)
            Return pso
        End Function

        Public Shared Function ProxyGet(ByVal handle As Integer, ByVal name As String) As Object
            Return FromNode(CallProgram("call", {New XAttribute("h", handle), New XAttribute("op", "get"), New XAttribute("n", name)}, Nothing, True))
        End Function

        Public Shared Sub ProxySet(ByVal handle As Integer, ByVal name As String, ByVal value As Object)
            CallProgram("call", {New XAttribute("h", handle), New XAttribute("op", "set"), New XAttribute("n", name)}, {ToNode(value, 1, 0)}, True)
        End Sub

        Public Shared Function ProxyCall(ByVal handle As Integer, ByVal name As String, ByVal args As Object()) As Object
            Dim nodes As New List(Of XElement)
            For Each a As Object In args
                nodes.Add(ToNode(a, 1, 0))
            Next
            Return FromNode(CallProgram("call", {New XAttribute("h", handle), New XAttribute("op", "invoke"), New XAttribute("n", name)}, nodes, True))
        End Function
#End Region

#Region "Values"
        ''' <summary>How deep an object of this kind is sent, so the program gets what it reads from it.</summary>
        Private Shared Function DepthFor(ByVal obj As Object, ByVal depth As Integer, ByVal level As Integer) As Integer
            If TypeOf obj Is ErrorRecord Then Return If(level <= 1, Math.Max(depth, 2), depth)
            If obj.GetType().FullName = "System.Management.Automation.PSToken" Then Return Math.Max(depth, 1)
            If obj.GetType().FullName = "System.Management.Automation.PSParseError" Then Return Math.Max(depth, 2)
            If TypeOf obj Is Exception OrElse TypeOf obj Is InvocationInfo OrElse TypeOf obj Is ErrorCategoryInfo Then Return Math.Max(depth, 1)
            If TypeOf obj Is CommandInfo Then Return If(level = 0, Math.Max(depth, 3), Math.Min(depth, 2))
            If TypeOf obj Is CommandParameterSetInfo Then Return Math.Max(depth, 2)
            If TypeOf obj Is CommandParameterInfo Then Return Math.Max(depth, 1)
            If TypeOf obj Is PSModuleInfo Then Return If(level = 0, Math.Max(depth, 1), Math.Min(depth, 1))
            If TypeOf obj Is CallStackFrame OrElse TypeOf obj Is PSVariable OrElse TypeOf obj Is CommandCompletion Then Return Math.Max(depth, 2)
            If TypeOf obj Is Breakpoint OrElse TypeOf obj Is Signature OrElse TypeOf obj Is CompletionResult Then Return Math.Max(depth, 1)
            Return depth
        End Function

        Friend Shared Function ToNode(ByVal value As Object, ByVal depth As Integer, ByVal level As Integer) As XElement
            If value Is Nothing Then Return New XElement("n")
            Dim pso As PSObject = TryCast(value, PSObject)
            Dim obj As Object = If(pso Is Nothing, value, pso.BaseObject)
            If obj Is Nothing Then Return New XElement("n")
            ' A switch ($append in a function) reaches the program as the Boolean it stands for.
            If TypeOf obj Is SwitchParameter Then obj = DirectCast(obj, SwitchParameter).IsPresent
            Dim handle As Object = Nothing
            If pso IsNot Nothing AndAlso _proxies.TryGetValue(pso, handle) Then Return New XElement("h", New XAttribute("id", handle))
            If Wire.PrimitiveType(obj) IsNot Nothing Then Return Wire.PrimitiveNode(obj)
            If TypeOf obj Is ScriptBlock Then Return New XElement("sb", obj.ToString())
            If TypeOf obj Is PSCredential Then
                Dim cred As PSCredential = CType(obj, PSCredential)
                Return New XElement("c", New XAttribute("u", If(cred.UserName, "")), If(cred.Password Is Nothing, "", cred.GetNetworkCredential().Password))
            End If
            If pso Is Nothing Then pso = PSObject.AsPSObject(value)
            Dim text As String
            Try
                text = pso.ToString()
            Catch ex As Exception
                text = obj.GetType().FullName
            End Try
            Dim o As New XElement("o", New XAttribute("s", If(text, "")))
            For Each tn As String In pso.TypeNames
                o.Add(New XElement("t", tn))
            Next
            If obj.GetType().IsEnum Then
                o.Add(New XAttribute("e", Convert.ToInt64(obj, Globalization.CultureInfo.InvariantCulture)))
                Return o
            End If
            ' Past nesting level 12, an object is sent as its text and type names only, whatever
            ' depth asks for. This bounds the recursion through objects that refer back to
            ' themselves.
            If TypeOf obj Is Type OrElse level > 12 Then Return o
            If TypeOf obj Is Security.Cryptography.X509Certificates.X509Certificate Then
                o.Add(New XElement("x", Convert.ToBase64String(CType(obj, Security.Cryptography.X509Certificates.X509Certificate).GetRawCertData())))
                Return o
            End If
            depth = DepthFor(obj, depth, level)
            Dim isCustom As Boolean = TypeOf obj Is PSCustomObject
            If Not isCustom AndAlso depth <= 0 Then Return o
            If TypeOf obj Is IDictionary Then
                For Each de As DictionaryEntry In CType(obj, IDictionary)
                    o.Add(New XElement("e", ToNode(de.Key, depth - 1, level + 1), ToNode(de.Value, depth - 1, level + 1)))
                Next
                Return o
            End If
            If TypeOf obj Is IEnumerable AndAlso Not TypeOf obj Is String AndAlso Not TypeOf obj Is Xml.XmlNode Then
                For Each item As Object In CType(obj, IEnumerable)
                    o.Add(New XElement("i", ToNode(item, depth - 1, level + 1)))
                Next
                Return o
            End If
            For Each p As PSPropertyInfo In pso.Properties
                Dim v As Object
                Try
                    v = p.Value
                Catch ex As Exception
                    Continue For
                End Try
                o.Add(New XElement("p", New XAttribute("n", p.Name), New XAttribute("m", CInt(p.MemberType)), ToNode(v, If(isCustom, depth, depth - 1), level + 1)))
            Next
            Return o
        End Function

        Friend Shared Function FromNode(ByVal node As XElement) As Object
            If node Is Nothing Then Return Nothing
            Select Case node.Name.LocalName
                Case "n"
                    Return Nothing
                Case "v"
                    Return Wire.ParsePrimitive(CStr(node.Attribute("t")), node.Value)
                Case "sb"
                    Return ScriptBlock.Create(node.Value)
                Case "ss"
                    Return ToSecure(node.Value)
                Case "c"
                    Return New PSCredential(CStr(node.Attribute("u")), ToSecure(node.Value))
                Case "h"
                    Return MakeProxy(node)
            End Select
            ' Any node with item children, or one typed System.Object[], comes back as an
            ' Object(). An array of another element type that arrives this way is therefore
            ' rebuilt as an object array.
            If node.Elements("i").Any() OrElse node.Elements("t").Any(Function(t) t.Value = "System.Object[]") Then
                Return node.Elements("i").Select(Function(i) FromNode(i.Elements().FirstOrDefault())).ToArray()
            End If
            If node.Elements("e").Any() OrElse node.Elements("t").Any(Function(t) t.Value = "System.Collections.Hashtable") Then
                ' Every dictionary, ordered ones included, is rebuilt as a Hashtable whose string
                ' keys match by ordinal comparison ignoring case. Key order and case-sensitive
                ' keys are therefore not kept.
                Dim table As New Hashtable(StringComparer.OrdinalIgnoreCase)
                For Each e As XElement In node.Elements("e")
                    table(FromNode(e.Elements().First())) = FromNode(e.Elements().Skip(1).First())
                Next
                Return table
            End If
            ' Anything else becomes a PSObject with note properties under the sent type names. The
            ' values are copies with no methods and no live base object behind them, so assigning
            ' a property changes only this copy.
            Dim pso As New PSObject()
            Dim types As List(Of String) = node.Elements("t").Select(Function(t) t.Value).ToList()
            For i As Integer = types.Count - 1 To 0 Step -1
                If Not pso.TypeNames.Contains(types(i)) Then pso.TypeNames.Insert(0, types(i))
            Next
            For Each p As XElement In node.Elements("p")
                pso.Properties.Add(New PSNoteProperty(CStr(p.Attribute("n")), FromNode(p.Elements().FirstOrDefault())))
            Next
            Return pso
        End Function

        Friend Shared Function ToSecure(ByVal text As String) As Security.SecureString
            Dim s As New Security.SecureString()
            For Each ch As Char In text
                s.AppendChar(ch)
            Next
            s.MakeReadOnly()
            Return s
        End Function

        Friend Shared Function FromSecure(ByVal s As Security.SecureString) As String
            If s Is Nothing Then Return Nothing
            Return New Net.NetworkCredential("", s).Password
        End Function
#End Region
    End Class

    ''' <summary>The host of the bridge's runspace: it hands every call to the program's own host.</summary>
    Friend Class BridgeHost
        Inherits PSHost
        Implements IHostSupportsInteractiveSession
        Private _name As String
        Private _version As Version
        Private _id As Guid
        Private _culture As Globalization.CultureInfo
        Private _uiCulture As Globalization.CultureInfo
        Private _ui As BridgeUI

        Friend Sub New(ByVal hello As XElement)
            ' When the hello lacks an attribute, the name falls back to Default Host, the version
            ' to 1.0 and the instance id to a fresh random Guid. UI and RawUI stay Nothing unless
            ' the ui and raw attributes are "1".
            _name = If(CStr(hello.Attribute("name")), "Default Host")
            _version = New Version(If(CStr(hello.Attribute("version")), "1.0"))
            _id = New Guid(If(CStr(hello.Attribute("instance")), Guid.NewGuid().ToString()))
            _culture = Globalization.CultureInfo.CurrentCulture
            _uiCulture = Globalization.CultureInfo.CurrentUICulture
            If CStr(hello.Attribute("ui")) = "1" Then _ui = New BridgeUI(CStr(hello.Attribute("raw")) = "1")
        End Sub

        Friend Shared Function [Call](ByVal name As String, ByVal wantReply As Boolean, ByVal ParamArray args As Object()) As XElement
            Dim nodes As New List(Of XElement)
            For Each a As Object In args
                If TypeOf a Is XElement Then nodes.Add(CType(a, XElement)) Else nodes.Add(Bridge.ToNode(a, 1, 0))
            Next
            Return Bridge.CallProgram("host", {New XAttribute("f", name)}, nodes, wantReply)
        End Function

        Public Overrides ReadOnly Property Name() As String
            Get
                Return _name
            End Get
        End Property
        Public Overrides ReadOnly Property Version() As Version
            Get
                Return _version
            End Get
        End Property
        Public Overrides ReadOnly Property InstanceId() As Guid
            Get
                Return _id
            End Get
        End Property
        Public Overrides ReadOnly Property UI() As PSHostUserInterface
            Get
                Return _ui
            End Get
        End Property
        Public Overrides ReadOnly Property CurrentCulture() As Globalization.CultureInfo
            Get
                Return _culture
            End Get
        End Property
        Public Overrides ReadOnly Property CurrentUICulture() As Globalization.CultureInfo
            Get
                Return _uiCulture
            End Get
        End Property
        ''' <summary>
        ''' The getter always gives True and the setter drops its value, although PSHost declares
        ''' DebuggerEnabled as a read/write property. Whatever is assigned, the runspace's debugger
        ''' events keep reaching OnDebuggerStop.
        ''' </summary>
        Public Overrides Property DebuggerEnabled() As Boolean
            Get
                Return True
            End Get
            Set(ByVal value As Boolean)
            End Set
        End Property
        ''' <summary>
        ''' The program is only told, and no reply is awaited. Nothing here ends pwsh, which goes on
        ''' until the program sends close or shuts the wire.
        ''' </summary>
        Public Overrides Sub SetShouldExit(ByVal exitCode As Integer)
            [Call]("SetShouldExit", False, exitCode)
        End Sub
        Public Overrides Sub EnterNestedPrompt()
            [Call]("EnterNestedPrompt", True)
        End Sub
        Public Overrides Sub ExitNestedPrompt()
            [Call]("ExitNestedPrompt", False)
        End Sub
        Public Overrides Sub NotifyBeginApplication()
            [Call]("NotifyBeginApplication", False)
        End Sub
        Public Overrides Sub NotifyEndApplication()
            [Call]("NotifyEndApplication", False)
        End Sub

        ''' <summary>Remote sessions entered (Enter-PSSession): the program's host pushes them too.</summary>
        Private ReadOnly _pushed As New Stack(Of Runspace)

        Public Sub PushRunspace(ByVal runspace As Runspace) Implements IHostSupportsInteractiveSession.PushRunspace
            Dim computer As String = Nothing
            Dim n As Integer = Remoting.Pushed(runspace, computer)
            [Call]("PushRunspace", True, n, computer)
            _pushed.Push(runspace)
        End Sub

        Public Sub PopRunspace() Implements IHostSupportsInteractiveSession.PopRunspace
            ' With no runspace pushed, the call returns at once and the program hears nothing, so
            ' its host is never asked to pop more runspaces than it was told to push.
            If _pushed.Count = 0 Then Return
            [Call]("PopRunspace", True)
            Remoting.Popped(_pushed.Pop())
        End Sub

        Public ReadOnly Property IsRunspacePushed() As Boolean Implements IHostSupportsInteractiveSession.IsRunspacePushed
            Get
                Return _pushed.Count > 0
            End Get
        End Property

        Public ReadOnly Property Runspace() As Runspace Implements IHostSupportsInteractiveSession.Runspace
            Get
                Return If(_pushed.Count > 0, _pushed.Peek(), Runspaces.Runspace.DefaultRunspace)
            End Get
        End Property
    End Class

    Friend Class BridgeUI
        Inherits PSHostUserInterface
        Private _raw As BridgeRawUI

        Friend Sub New(ByVal hasRaw As Boolean)
            If hasRaw Then _raw = New BridgeRawUI()
        End Sub

        Private Shared Function [Call](ByVal name As String, ByVal wantReply As Boolean, ByVal ParamArray args As Object()) As XElement
            Return BridgeHost.Call(name, wantReply, args)
        End Function

        ' The program's console shows text as it is: the terminal escape sequences pwsh's formatting
        ' puts into host output (colours of table headers and errors) are taken out.
        Private Shared ReadOnly _escapes As New Regex("\x1B(\[[0-?]*[ -/]*[@-~]|\][^\x07\x1B]*(\x07|\x1B\\)?)")
        Private Shared Function Plain(ByVal text As String) As String
            If text Is Nothing OrElse text.IndexOf(ChrW(27)) < 0 Then Return text
            Return _escapes.Replace(text, "")
        End Function

        Public Overrides ReadOnly Property RawUI() As PSHostRawUserInterface
            Get
                Return _raw
            End Get
        End Property
        Public Overrides Function ReadLine() As String
            Return CStr(Bridge.FromNode([Call]("ReadLine", True)))
        End Function
        Public Overrides Function ReadLineAsSecureString() As Security.SecureString
            Return TryCast(Bridge.FromNode([Call]("ReadLineAsSecureString", True)), Security.SecureString)
        End Function
        Public Overrides Sub Write(ByVal value As String)
            [Call]("Write", False, Plain(value))
        End Sub
        Public Overrides Sub Write(ByVal foregroundColor As ConsoleColor, ByVal backgroundColor As ConsoleColor, ByVal value As String)
            [Call]("Write3", False, CInt(foregroundColor), CInt(backgroundColor), Plain(value))
        End Sub
        Public Overrides Sub WriteLine()
            [Call]("WriteLine0", False)
        End Sub
        Public Overrides Sub WriteLine(ByVal value As String)
            [Call]("WriteLine", False, Plain(value))
        End Sub
        Public Overrides Sub WriteLine(ByVal foregroundColor As ConsoleColor, ByVal backgroundColor As ConsoleColor, ByVal value As String)
            [Call]("WriteLine3", False, CInt(foregroundColor), CInt(backgroundColor), Plain(value))
        End Sub
        Public Overrides Sub WriteErrorLine(ByVal value As String)
            [Call]("WriteErrorLine", False, Plain(value))
        End Sub
        Public Overrides Sub WriteDebugLine(ByVal message As String)
            [Call]("WriteDebugLine", False, Plain(message))
        End Sub
        Public Overrides Sub WriteVerboseLine(ByVal message As String)
            [Call]("WriteVerboseLine", False, Plain(message))
        End Sub
        Public Overrides Sub WriteWarningLine(ByVal message As String)
            [Call]("WriteWarningLine", False, Plain(message))
        End Sub
        Public Overrides Sub WriteProgress(ByVal sourceId As Long, ByVal record As ProgressRecord)
            [Call]("WriteProgress", False, sourceId, record.ActivityId, record.ParentActivityId, record.Activity, record.StatusDescription,
                   record.CurrentOperation, record.PercentComplete, record.SecondsRemaining, CInt(record.RecordType))
        End Sub
        Public Overrides Function Prompt(ByVal caption As String, ByVal message As String, ByVal descriptions As Collection(Of FieldDescription)) As Dictionary(Of String, PSObject)
            Dim fields As New List(Of Object) From {caption, message}
            For Each d As FieldDescription In descriptions
                fields.Add(New XElement("fd", New XAttribute("n", d.Name), New XAttribute("l", If(d.Label, "")), New XAttribute("h", If(d.HelpMessage, "")),
                                        New XAttribute("t", If(d.ParameterTypeName, "")), New XAttribute("ft", If(d.ParameterTypeFullName, "")),
                                        New XAttribute("m", If(d.IsMandatory, "1", "0"))))
            Next
            Dim answer As XElement = [Call]("Prompt", True, fields.ToArray())
            Dim result As New Dictionary(Of String, PSObject)
            ' A missing answer gives an empty dictionary rather than an error. Each returned entry
            ' is a key node followed by a value node, and a null value stays Nothing instead of
            ' being wrapped in a PSObject.
            If answer IsNot Nothing Then
                For Each e As XElement In answer.Elements("e")
                    Dim v As Object = Bridge.FromNode(e.Elements().Skip(1).First())
                    result(CStr(Bridge.FromNode(e.Elements().First()))) = If(v Is Nothing, Nothing, PSObject.AsPSObject(v))
                Next
            End If
            Return result
        End Function
        Public Overrides Function PromptForCredential(ByVal caption As String, ByVal message As String, ByVal userName As String, ByVal targetName As String) As PSCredential
            Return TryCast(Bridge.FromNode([Call]("PromptForCredential", True, caption, message, userName, targetName)), PSCredential)
        End Function
        Public Overrides Function PromptForCredential(ByVal caption As String, ByVal message As String, ByVal userName As String, ByVal targetName As String, ByVal allowedCredentialTypes As PSCredentialTypes, ByVal options As PSCredentialUIOptions) As PSCredential
            Return TryCast(Bridge.FromNode([Call]("PromptForCredential6", True, caption, message, userName, targetName, CInt(allowedCredentialTypes), CInt(options))), PSCredential)
        End Function
        Public Overrides Function PromptForChoice(ByVal caption As String, ByVal message As String, ByVal choices As Collection(Of ChoiceDescription), ByVal defaultChoice As Integer) As Integer
            Dim args As New List(Of Object) From {caption, message, defaultChoice}
            For Each ch As ChoiceDescription In choices
                args.Add(New XElement("ch", New XAttribute("l", If(ch.Label, "")), New XAttribute("h", If(ch.HelpMessage, ""))))
            Next
            ' CInt of a null answer is 0, so when the program sends nothing back, the first choice
            ' is taken rather than defaultChoice.
            Return CInt(Bridge.FromNode([Call]("PromptForChoice", True, args.ToArray())))
        End Function
    End Class

    ''' <summary>The raw console of the program's host; values travel as short texts.</summary>
    Friend Class BridgeRawUI
        Inherits PSHostRawUserInterface

        Private Shared Function [Get](ByVal name As String) As String
            Return CStr(Bridge.FromNode(BridgeHost.Call("get_" & name, True)))
        End Function
        Private Shared Sub [Set](ByVal name As String, ByVal value As String)
            BridgeHost.Call("set_" & name, False, value)
        End Sub
        Private Shared Function Ints(ByVal text As String) As Integer()
            ' A null or empty reply reads as four zeros. A colour getter then yields Black and a
            ' size or position getter (0,0), where a real console's raw UI would report the
            ' console's state.
            If String.IsNullOrEmpty(text) Then Return New Integer() {0, 0, 0, 0}
            Return text.Split(","c).Select(Function(s) Integer.Parse(s, Globalization.CultureInfo.InvariantCulture)).ToArray()
        End Function
        Private Shared Function Text(ByVal c As Coordinates) As String
            Return c.X & "," & c.Y
        End Function
        Private Shared Function Text(ByVal r As Rectangle) As String
            Return r.Left & "," & r.Top & "," & r.Right & "," & r.Bottom
        End Function
        Private Shared Function Text(ByVal cell As BufferCell) As String
            Return AscW(cell.Character) & "," & CInt(cell.ForegroundColor) & "," & CInt(cell.BackgroundColor) & "," & CInt(cell.BufferCellType)
        End Function

        Public Overrides Property ForegroundColor() As ConsoleColor
            Get
                Return CType(Ints([Get]("ForegroundColor"))(0), ConsoleColor)
            End Get
            Set(ByVal value As ConsoleColor)
                [Set]("ForegroundColor", CInt(value).ToString())
            End Set
        End Property
        Public Overrides Property BackgroundColor() As ConsoleColor
            Get
                Return CType(Ints([Get]("BackgroundColor"))(0), ConsoleColor)
            End Get
            Set(ByVal value As ConsoleColor)
                [Set]("BackgroundColor", CInt(value).ToString())
            End Set
        End Property
        Public Overrides Property CursorPosition() As Coordinates
            Get
                Dim v As Integer() = Ints([Get]("CursorPosition"))
                Return New Coordinates(v(0), v(1))
            End Get
            Set(ByVal value As Coordinates)
                [Set]("CursorPosition", Text(value))
            End Set
        End Property
        Public Overrides Property WindowPosition() As Coordinates
            Get
                Dim v As Integer() = Ints([Get]("WindowPosition"))
                Return New Coordinates(v(0), v(1))
            End Get
            Set(ByVal value As Coordinates)
                [Set]("WindowPosition", Text(value))
            End Set
        End Property
        Public Overrides Property CursorSize() As Integer
            Get
                Return Ints([Get]("CursorSize"))(0)
            End Get
            Set(ByVal value As Integer)
                [Set]("CursorSize", value.ToString())
            End Set
        End Property
        Public Overrides Property BufferSize() As Size
            Get
                Dim v As Integer() = Ints([Get]("BufferSize"))
                Return New Size(v(0), v(1))
            End Get
            Set(ByVal value As Size)
                [Set]("BufferSize", value.Width & "," & value.Height)
            End Set
        End Property
        Public Overrides Property WindowSize() As Size
            Get
                Dim v As Integer() = Ints([Get]("WindowSize"))
                Return New Size(v(0), v(1))
            End Get
            Set(ByVal value As Size)
                [Set]("WindowSize", value.Width & "," & value.Height)
            End Set
        End Property
        Public Overrides ReadOnly Property MaxWindowSize() As Size
            Get
                Dim v As Integer() = Ints([Get]("MaxWindowSize"))
                Return New Size(v(0), v(1))
            End Get
        End Property
        Public Overrides ReadOnly Property MaxPhysicalWindowSize() As Size
            Get
                Dim v As Integer() = Ints([Get]("MaxPhysicalWindowSize"))
                Return New Size(v(0), v(1))
            End Get
        End Property
        Public Overrides ReadOnly Property KeyAvailable() As Boolean
            Get
                Return [Get]("KeyAvailable") = "1"
            End Get
        End Property
        Public Overrides Property WindowTitle() As String
            Get
                Return [Get]("WindowTitle")
            End Get
            Set(ByVal value As String)
                [Set]("WindowTitle", value)
            End Set
        End Property
        Public Overrides Function ReadKey(ByVal options As ReadKeyOptions) As KeyInfo
            Dim v As Integer() = Ints(CStr(Bridge.FromNode(BridgeHost.Call("ReadKey", True, CInt(options)))))
            ' The reply is four comma-separated numbers: the virtual key code, the character code,
            ' the ControlKeyStates flags, and 1 for a key press.
            Return New KeyInfo(v(0), ChrW(v(1)), CType(v(2), ControlKeyStates), v(3) = 1)
        End Function
        Public Overrides Sub FlushInputBuffer()
            BridgeHost.Call("FlushInputBuffer", False)
        End Sub
        Public Overrides Sub SetBufferContents(ByVal origin As Coordinates, ByVal contents As BufferCell(,))
            Dim rows As New List(Of String)
            For r As Integer = 0 To contents.GetLength(0) - 1
                Dim cells As New List(Of String)
                For c As Integer = 0 To contents.GetLength(1) - 1
                    cells.Add(Text(contents(r, c)))
                Next
                rows.Add(String.Join(";", cells))
            Next
            BridgeHost.Call("SetBufferContents", False, Text(origin), String.Join("|", rows))
        End Sub
        Public Overrides Sub SetBufferContents(ByVal rectangle As Rectangle, ByVal fill As BufferCell)
            BridgeHost.Call("FillBufferContents", False, Text(rectangle), Text(fill))
        End Sub
        Public Overrides Function GetBufferContents(ByVal rectangle As Rectangle) As BufferCell(,)
            Dim textRows As String = CStr(Bridge.FromNode(BridgeHost.Call("GetBufferContents", True, Text(rectangle))))
            Dim rows As String() = If(String.IsNullOrEmpty(textRows), New String() {}, textRows.Split("|"c))
            Dim width As Integer = If(rows.Length = 0, 0, rows(0).Split(";"c).Length)
            ' With no rows the array is 0 by 0, with bounds of -1. The width comes from the first
            ' row alone, so a shorter later row leaves its trailing cells as default BufferCell
            ' values, and extra cells in a longer row are dropped.
            Dim result(rows.Length - 1, width - 1) As BufferCell
            For r As Integer = 0 To rows.Length - 1
                Dim cells As String() = rows(r).Split(";"c)
                For c As Integer = 0 To Math.Min(width, cells.Length) - 1
                    Dim v As Integer() = Ints(cells(c))
                    result(r, c) = New BufferCell(ChrW(v(0)), CType(v(1), ConsoleColor), CType(v(2), ConsoleColor), CType(v(3), BufferCellType))
                Next
            Next
            Return result
        End Function
        Public Overrides Sub ScrollBufferContents(ByVal source As Rectangle, ByVal destination As Coordinates, ByVal clip As Rectangle, ByVal fill As BufferCell)
            BridgeHost.Call("ScrollBufferContents", False, Text(source), Text(destination), Text(clip), Text(fill))
        End Sub
    End Class
End Namespace
