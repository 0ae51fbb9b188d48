' Stand-in for the PowerShell engine: the link to one long-lived pwsh process. pwsh loads the
' bridge library that travels inside this DLL, keeps one runspace, and answers the requests sent
' here over its standard input and output. The path of pwsh comes from the PSP_PWSH environment
' variable; without it /opt/pwsh/pwsh (where the README installs the tool) or else pwsh on PATH.
Imports System.Collections.Concurrent
Imports System.IO
Imports System.Management.Automation.Host
Imports System.Management.Automation.Runspaces
Imports System.Text
Imports System.Threading
Imports System.Xml.Linq
Imports PspWire

Namespace System.Management.Automation
    Partial Friend Class PwshSession
        Private Shared _nextId As Integer
        Private Shared _parser As Runspace
        Private Shared ReadOnly _parserLock As New Object()

        Private _runspace As Runspace
        Private _process As Process
        Private _input As StreamWriter
        Private ReadOnly _writeLock As New Object()
        Private ReadOnly _queues As New ConcurrentDictionary(Of Integer, BlockingCollection(Of XElement))()
        Private ReadOnly _handles As New Dictionary(Of Integer, Object)()
        Private _ended As Boolean
        ' Native programs running (between the host's NotifyBeginApplication and NotifyEndApplication).
        Private _native As Integer

        Friend Sub New(ByVal runspace As Runspace)
            _runspace = runspace
        End Sub

#Region "Process"
        ''' <summary>pwsh to start: PSP_PWSH, else the tool path the README installs to, else pwsh on PATH.</summary>
        Friend Shared Function PwshPath() As String
            Dim p As String = Environment.GetEnvironmentVariable("PSP_PWSH")
            If Not String.IsNullOrEmpty(p) Then Return p
            If File.Exists("/opt/pwsh/pwsh") Then Return "/opt/pwsh/pwsh"
            Return "pwsh"
        End Function

        ''' <summary>Writes the embedded bridge library to a folder of its own and returns its path.</summary>
        Private Shared Function BridgePath() As String
            Dim bytes As Byte()
            Using s As Stream = GetType(PwshSession).Assembly.GetManifestResourceStream("PspPwshBridge.dll")
                Using ms As New MemoryStream()
                    s.CopyTo(ms)
                    bytes = ms.ToArray()
                End Using
            End Using
            Dim hash As String
            Using md5 As Security.Cryptography.MD5 = Security.Cryptography.MD5.Create()
                hash = BitConverter.ToString(md5.ComputeHash(bytes)).Replace("-", "")
            End Using
            Dim dir As String = Path.Combine(Path.GetTempPath(), "psp-pwsh-bridge-" & hash)
            Dim file As String = Path.Combine(dir, "PspPwshBridge.dll")
            If Not IO.File.Exists(file) Then
                Directory.CreateDirectory(dir)
                Dim temp As String = file & "." & Guid.NewGuid().ToString("N")
                IO.File.WriteAllBytes(temp, bytes)
                Try
                    IO.File.Move(temp, file)
                Catch ex As IOException
                    IO.File.Delete(temp)
                End Try
            End If
            Return file
        End Function

        Friend Sub Start()
            Dim psi As New ProcessStartInfo(PwshPath())
            psi.Arguments = "-NoLogo -NoProfile -NonInteractive -Command ""Add-Type -Path '" & BridgePath().Replace("'", "''") & "'; [PspPwshBridge.Bridge]::Run()"""
            psi.UseShellExecute = False
            psi.RedirectStandardInput = True
            psi.RedirectStandardOutput = True
            psi.RedirectStandardError = True
            psi.CreateNoWindow = True
            psi.StandardOutputEncoding = New UTF8Encoding(False)
            psi.StandardErrorEncoding = New UTF8Encoding(False)
            psi.EnvironmentVariables("POWERSHELL_TELEMETRY_OPTOUT") = "1"
            psi.EnvironmentVariables("POWERSHELL_UPDATECHECK") = "Off"
            ' Modules beside this library (the stand-in for SQL Server's sqlps, stubs/sqlps) are found by name.
            Dim modules As String = Path.Combine(Path.GetDirectoryName(GetType(PwshSession).Assembly.Location), "Modules")
            psi.EnvironmentVariables("PSModulePath") = modules & If(String.IsNullOrEmpty(psi.EnvironmentVariables("PSModulePath")), "", Path.PathSeparator & psi.EnvironmentVariables("PSModulePath"))
            _process = Process.Start(psi)
            _input = New StreamWriter(_process.StandardInput.BaseStream, New UTF8Encoding(False))
            _input.AutoFlush = True
            AddHandler _process.ErrorDataReceived, AddressOf OnStandardError
            _process.BeginErrorReadLine()

            Dim q As BlockingCollection(Of XElement) = Register(0)
            Dim reader As New Thread(AddressOf ReadLoop)
            reader.IsBackground = True
            reader.Start()

            Dim hello As XElement = Wire.Msg("hello", 0)
            Dim host As PSHost = _runspace.Host
            If host IsNot Nothing Then
                hello.Add(New XAttribute("name", If(host.Name, "")), New XAttribute("version", If(host.Version, New Version(1, 0)).ToString()), New XAttribute("instance", host.InstanceId.ToString()))
                If host.UI IsNot Nothing Then
                    hello.Add(New XAttribute("ui", "1"))
                    If host.UI.RawUI IsNot Nothing Then hello.Add(New XAttribute("raw", "1"))
                End If
            End If
            Send(hello)
            Dim ready As XElement = q.Take()
            Unregister(0)
            If CStr(ready.Attribute("k")) <> "ready" Then Throw New RuntimeException("pwsh (" & PwshPath() & ") did not start: " & CStr(ready.Attribute("err")))
        End Sub

        Friend Sub Close()
            Try
                Send(Wire.Msg("close", 0))
                If Not _process.WaitForExit(3000) Then _process.Kill()
            Catch ex As Exception
            End Try
        End Sub

        Private Sub OnStandardError(ByVal sender As Object, ByVal e As DataReceivedEventArgs)
            If e.Data Is Nothing Then Return
            Trace.WriteLine("pwsh: " & e.Data)
        End Sub

        Private Sub Send(ByVal message As XElement)
            Dim line As String = Wire.Format(message)
            SyncLock _writeLock
                If _ended Then Throw New RuntimeException("The pwsh process of this runspace has ended.")
                _input.WriteLine(line)
            End SyncLock
        End Sub

        Private Function Register(ByVal id As Integer) As BlockingCollection(Of XElement)
            Dim q As New BlockingCollection(Of XElement)()
            _queues(id) = q
            Return q
        End Function

        Private Sub Unregister(ByVal id As Integer)
            Dim q As BlockingCollection(Of XElement) = Nothing
            _queues.TryRemove(id, q)
        End Sub

        ''' <summary>Hands each message to the call waiting for its request; plain text goes to the host.</summary>
        Private Sub ReadLoop()
            Dim reader As StreamReader = _process.StandardOutput
            Do
                Dim line As String = Nothing
                Try
                    line = reader.ReadLine()
                Catch ex As Exception
                End Try
                If line Is Nothing Then Exit Do
                Dim m As XElement = Nothing
                Try
                    m = Wire.Parse(line)
                Catch ex As Exception
                End Try
                If m Is Nothing Then
                    Dim ui As PSHostUserInterface = If(_runspace.Host Is Nothing, Nothing, _runspace.Host.UI)
                    If ui IsNot Nothing Then ui.WriteLine(line)
                    Continue Do
                End If
                Dim q As BlockingCollection(Of XElement) = Nothing
                If _queues.TryGetValue(CInt(m.Attribute("id")), q) Then
                    q.Add(m)
                Else
                    Try
                        Handle(m, Nothing)
                    Catch ex As Exception
                    End Try
                End If
            Loop
            SyncLock _writeLock
                _ended = True
            End SyncLock
            For Each id As Integer In _queues.Keys
                Dim q As BlockingCollection(Of XElement) = Nothing
                If _queues.TryGetValue(id, q) Then q.Add(New XElement("m", New XAttribute("k", "done"), New XAttribute("id", id), New XAttribute("st", "Failed"), New XAttribute("err", "pwsh (" & PwshPath() & ") ended.")))
            Next
        End Sub
#End Region

#Region "Pipelines"
        ''' <summary>Runs the pipeline's commands in pwsh and waits for the end, handling what pwsh sends meanwhile.</summary>
        Friend Sub Run(ByVal p As Pipeline, ByVal commands As CommandCollection, ByVal input As List(Of Object), ByVal nested As Boolean, ByVal addToHistory As Boolean)
            Dim id As Integer = Interlocked.Increment(_nextId)
            Dim q As BlockingCollection(Of XElement) = Register(id)
            Try
                Dim m As XElement = Wire.Msg("run", id)
                If addToHistory Then m.Add(New XAttribute("hist", "1"))
                If p.Runspace.RemoteId <> 0 Then m.Add(New XAttribute("rs", p.Runspace.RemoteId))
                For Each c As Command In commands
                    Dim cmd As New XElement("cmd", New XAttribute("script", If(c.IsScript, "1", "0")), New XAttribute("local", If(c.UseLocalScope, "1", "0")),
                                            New XAttribute("merge", If(c._mergeError, "1", "0")), New XElement("text", c.CommandText))
                    For Each prm As CommandParameter In c.Parameters
                        ' A parameter added by name alone is a switch and travels without a value.
                        Dim x As New XElement("prm", New XAttribute("n", If(prm.Name, "")))
                        If prm._hasValue Then x.Add(ToNode(prm.Value, 2))
                        cmd.Add(x)
                    Next
                    m.Add(cmd)
                Next
                If input IsNot Nothing AndAlso input.Count > 0 Then
                    m.Add(New XElement("in", input.Select(Function(o) ToNode(o, 2))))
                End If
                SyncLock p.StateLock
                    If p.PipelineStateInfo.State = PipelineState.Stopped Then Return
                    p.RequestId = id
                    If p.PipelineStateInfo.State = PipelineState.NotStarted Then p.SetState(PipelineState.Running, Nothing)
                    p.Sent = True
                    Send(m)
                End SyncLock
                Do
                    Dim msg As XElement = Nothing
                    If Not q.TryTake(msg, If(_native > 0 AndAlso addToHistory, 50, Timeout.Infinite)) Then
                        PassTypedLine(p)
                        Continue Do
                    End If
                    If CStr(msg.Attribute("k")) = "done" Then
                        Finish(p, msg)
                        Exit Do
                    End If
                    Try
                        Handle(msg, p)
                    Catch ex As Exception
                        ' A message that cannot be taken in must not stop the pipeline from ending.
                        Trace.WriteLine("pwsh message not handled: " & ex.ToString())
                    End Try
                Loop
            Finally
                Unregister(id)
            End Try
        End Sub

        Private Sub Finish(ByVal p As Pipeline, ByVal msg As XElement)
            Select Case CStr(msg.Attribute("st"))
                Case "Completed"
                    p.SetState(PipelineState.Completed, Nothing)
                Case "Stopped"
                    p.SetState(PipelineState.Stopped, New PipelineStoppedException())
                Case Else
                    Dim ex As Exception = Nothing
                    If msg.HasElements Then ex = TryCast(FromNode(msg.Elements().First()), Exception)
                    If ex Is Nothing Then ex = New RuntimeException(If(CStr(msg.Attribute("err")), "The pipeline failed."))
                    p.SetState(PipelineState.Failed, ex)
            End Select
        End Sub

        ''' <summary>
        ''' A native program runs for a command line typed at the host's prompt: a line typed in the
        ''' console (read through the host, which shows it) is its standard input. Ctrl+C there
        ''' stops the pipeline.
        ''' </summary>
        Private Sub PassTypedLine(ByVal p As Pipeline)
            Dim ui As PSHostUserInterface = _runspace.Host.UI
            If ui Is Nothing OrElse ui.RawUI Is Nothing OrElse Not ui.RawUI.KeyAvailable Then Return
            Dim line As String
            Try
                line = ui.ReadLine()
            Catch ex As PipelineStoppedException
                p.StopAsync()
                Return
            End Try
            Dim m As XElement = Wire.Msg("stdin", 0)
            m.Value = line & vbLf
            Send(m)
        End Sub

        Friend Sub StopRequest(ByVal p As Pipeline)
            Send(Wire.Msg("stop", p.RequestId))
        End Sub

        ''' <summary>One message pwsh sent while a pipeline runs (p is Nothing outside any pipeline).</summary>
        Private Sub Handle(ByVal msg As XElement, ByVal p As Pipeline)
            Select Case CStr(msg.Attribute("k"))
                Case "out"
                    If p IsNot Nothing Then p.AddOutput(ToPSObject(msg.Elements().First()))
                Case "err"
                    If p IsNot Nothing Then p.AddError(ToPSObject(msg.Elements().First()))
                Case "host"
                    Answer(msg, Function() HostCall(CStr(msg.Attribute("f")), msg.Elements().ToList()))
                Case "call"
                    Answer(msg, Function() ObjectCall(msg))
                Case "dbgstop"
                    Dim inv As InvocationInfo = TryCast(FromNode(msg.Element("inv").Elements().First()), InvocationInfo)
                    Dim bps As New Collection(Of Breakpoint)
                    For Each b As XElement In msg.Elements("bp")
                        Dim bp As Breakpoint = TryCast(FromNode(b.Elements().First()), Breakpoint)
                        If bp IsNot Nothing Then bps.Add(bp)
                    Next
                    Dim e As New DebuggerStopEventArgs(inv, bps)
                    Try
                        _runspace.Debugger.OnDebuggerStop(e)
                    Finally
                        Dim r As XElement = Wire.Msg("resume", CInt(msg.Attribute("id")))
                        r.Add(New XAttribute("a", e.ResumeAction.ToString()))
                        Send(r)
                    End Try
                Case "bpupd"
                    Dim bp As Breakpoint = TryCast(FromNode(msg.Elements().First()), Breakpoint)
                    Dim kind As BreakpointUpdateType = CType([Enum].Parse(GetType(BreakpointUpdateType), CStr(msg.Attribute("u"))), BreakpointUpdateType)
                    If bp IsNot Nothing Then _runspace.Debugger.OnBreakpointUpdated(New BreakpointUpdatedEventArgs(bp, kind))
            End Select
        End Sub

        ''' <summary>Runs a call from pwsh and sends back its result, or its error, when pwsh waits for one.</summary>
        Private Sub Answer(ByVal msg As XElement, ByVal work As Func(Of XElement))
            Dim reply As XElement = Wire.Msg("reply", 0)
            reply.Add(New XAttribute("c", CStr(msg.Attribute("c"))))
            Try
                Dim result As XElement = work()
                reply.Add(If(result, New XElement("n")))
            Catch ex As Exception
                If TypeOf ex Is Reflection.TargetInvocationException AndAlso ex.InnerException IsNot Nothing Then ex = ex.InnerException
                reply.Add(New XAttribute("err", ex.Message))
            End Try
            If msg.Attribute("noreply") Is Nothing Then Send(reply)
        End Sub
#End Region

#Region "Variables"
        Friend Function GetVariable(ByVal name As String) As Object
            If String.Equals(name, "ExecutionContext", StringComparison.OrdinalIgnoreCase) Then Return New EngineIntrinsics()
            Dim p As Pipeline = _runspace.CreatePipeline()
            Dim c As New Command("Get-Variable")
            c.Parameters.Add("Name", name)
            c.Parameters.Add("ValueOnly", True)
            c.Parameters.Add("ErrorAction", "Ignore")
            p.Commands.Add(c)
            Dim result As Collection(Of PSObject) = p.Invoke()
            If result.Count = 0 OrElse result(0) Is Nothing Then Return Nothing
            Dim value As Object = result(0).BaseObject
            If TypeOf value Is DeserializedObject Then Return result(0)
            Return value
        End Function

        ''' <summary>Sets a global variable; a program object is reachable from pwsh through its members.</summary>
        Friend Sub SetVariable(ByVal name As String, ByVal value As Object)
            Dim p As Pipeline = _runspace.CreatePipeline()
            Dim c As New Command("Set-Variable")
            c.Parameters.Add("Name", name)
            c.Parameters.Add("Value", value)
            c.Parameters.Add("Scope", "Global")
            p.Commands.Add(c)
            p.Invoke()
        End Sub
#End Region

#Region "Parser"
        ''' <summary>A runspace of its own, without a host, that answers the parser questions.</summary>
        Private Shared Function ParserRunspace() As Runspace
            SyncLock _parserLock
                If _parser Is Nothing OrElse _parser.RunspaceStateInfo.State <> RunspaceState.Opened Then
                    _parser = RunspaceFactory.CreateRunspace()
                    _parser.Open()
                End If
                Return _parser
            End SyncLock
        End Function

        Private Shared Function ParserInvoke(ByVal script As String, ByVal text As String) As Collection(Of PSObject)
            Dim rs As Runspace = ParserRunspace()
            SyncLock rs
                Dim p As Pipeline = rs.CreatePipeline()
                Dim c As New Command(script, True, True)
                c.Parameters.Add("t", If(text, ""))
                p.Commands.Add(c)
                Return p.Invoke()
            End SyncLock
        End Function

        Friend Shared Sub Tokenize(ByVal script As String, ByVal tokens As Collection(Of PSToken), ByVal errors As Collection(Of PSParseError))
            Dim result As Collection(Of PSObject) = ParserInvoke("param($t) $e = $null; $k = [System.Management.Automation.PSParser]::Tokenize($t, [ref]$e); foreach ($x in $k) { $x }; foreach ($x in $e) { $x }", script)
            For Each o As PSObject In result
                If TypeOf o.BaseObject Is PSToken Then tokens.Add(CType(o.BaseObject, PSToken))
                If TypeOf o.BaseObject Is PSParseError Then errors.Add(CType(o.BaseObject, PSParseError))
            Next
        End Sub

        ''' <summary>The ParseException pwsh gives for the text, or Nothing when it parses.</summary>
        Friend Shared Function CheckSyntax(ByVal script As String) As Exception
            Dim result As Collection(Of PSObject) = ParserInvoke("param($t) try { $null = [scriptblock]::Create($t) } catch { $x = $_.Exception; while ($x -and $x -isnot [System.Management.Automation.ParseException]) { $x = $x.InnerException }; if ($x) { $x } else { $_.Exception } }", script)
            If result.Count = 0 Then Return Nothing
            Return TryCast(result(0).BaseObject, Exception)
        End Function
#End Region
    End Class
End Namespace
