' Part of the stand-in for the PowerShell engine, inside pwsh: a stand-in for the remote endpoint of
' this machine. WinRM (WSMan) can't be had here, so Invoke-Command, New-PSSession and
' Enter-PSSession get functions of the same names in front of the cmdlets. A computer name that
' resolves to this machine (localhost, 127.0.0.1, the host name) gets a session in a separate pwsh
' process (the out-of-process runspace pwsh's background jobs run in); the credential and the
' WSMan options are ignored, and output carries the computer name as it was given. Any other name
' fails with PowerShell's connection error. Sessions given by -Session, and the other parameter
' sets, go to the cmdlets unchanged.
Option Strict On
Imports System.Collections.Concurrent
Imports System.Management.Automation
Imports System.Management.Automation.Host
Imports System.Management.Automation.Remoting
Imports System.Management.Automation.Runspaces
Imports System.Net
Imports System.Net.NetworkInformation
Imports System.Reflection
Imports System.Threading

Namespace PspPwshBridge

    Public NotInheritable Class Remoting
        Private Shared ReadOnly Commands As String() = {"Invoke-Command", "New-PSSession", "Enter-PSSession"}
        ''' <summary>Parameters that only tell how to reach a computer through WSMan.</summary>
        Private Shared ReadOnly WSManParameters As String() = {"ComputerName", "Credential", "Port", "UseSSL", "Authentication", "CertificateThumbprint",
                                                               "ApplicationName", "ConfigurationName", "SessionOption", "EnableNetworkAccess", "AllowRedirection"}
        ''' <summary>Computer names as given, by the instance id of their session's runspace.</summary>
        Private Shared ReadOnly _names As New ConcurrentDictionary(Of Guid, String)()
        ''' <summary>Runspaces pushed on the host, by the number the program knows them by.</summary>
        Private Shared ReadOnly _pushed As New ConcurrentDictionary(Of Integer, Runspace)()
        Private Shared _lastPushed As Integer
        ''' <summary>Runspaces Enter-PSSession opened for a computer name: closed when they are left.</summary>
        Private Shared ReadOnly _closeOnPop As New ConcurrentDictionary(Of Guid, Runspace)()
        Private Shared ReadOnly _left As New ConcurrentQueue(Of Runspace)()

        Private _pipeline As SteppablePipeline
        Private ReadOnly _temporary As New List(Of PSSession)

        Private Sub New()
        End Sub

        ''' <summary>
        ''' A script that makes the functions that stand in front of the cmdlets, with the cmdlets'
        ''' parameters, in a module of the cmdlets' own name that is not imported: completion then
        ''' offers them by their plain names, and the module-qualified names still find the cmdlets.
        ''' </summary>
        Friend Shared Function FunctionsScript(ByVal iss As InitialSessionState) As String
            Dim script As String = "$null = New-Module -Name Microsoft.PowerShell.Core -ScriptBlock {" & vbLf
            For Each name As String In Commands
                Dim md As New CommandMetadata(iss.Commands(name).OfType(Of SessionStateCmdletEntry)().First().ImplementingType)
                script &= "function " & name & " {" & vbLf & ProxyCommand.GetCmdletBindingAttribute(md) & vbLf & "param(" & ProxyCommand.GetParamBlock(md) & ")" & vbLf &
                    "begin { try { $remoting = [PspPwshBridge.Remoting]::Begin($PSCmdlet, $PSBoundParameters) } catch { $PSCmdlet.ThrowTerminatingError($_) } }" & vbLf &
                    "process { $remoting.Process($_) }" & vbLf & "end { $remoting.End() }" & vbLf & "clean { if ($remoting) { $remoting.Clean() } }" & vbLf &
                    "<#" & vbLf & ".ForwardHelpTargetName Microsoft.PowerShell.Core\" & name & vbLf & ".ForwardHelpCategory Cmdlet" & vbLf & "#>" & vbLf & "}" & vbLf
            Next
            Return script & "}"
        End Function

        ''' <summary>
        ''' Begins the command: computer names become sessions (or connection errors), and the cmdlet
        ''' runs with those sessions. Enter-PSSession pushes the session's runspace itself, as the
        ''' cmdlet does for a computer name; New-PSSession writes the sessions out.
        ''' </summary>
        Public Shared Function Begin(ByVal cmdlet As PSCmdlet, ByVal bound As Dictionary(Of String, Object)) As Remoting
            Dim r As New Remoting()
            Dim command As String = cmdlet.MyInvocation.MyCommand.Name
            If bound.ContainsKey("ComputerName") Then
                Dim sessions As New List(Of PSSession)
                For Each computer As String In LanguagePrimitives.ConvertTo(Of String())(bound("ComputerName"))
                    Dim reason As String = Nothing
                    Dim session As PSSession = Connect(computer, cmdlet, command = "New-PSSession", reason)
                    If session Is Nothing Then
                        cmdlet.WriteError(ConnectionError(command, computer, reason))
                    Else
                        sessions.Add(session)
                    End If
                Next
                If command = "New-PSSession" Then
                    Dim names As String() = If(bound.ContainsKey("Name"), LanguagePrimitives.ConvertTo(Of String())(bound("Name")), New String() {})
                    For i As Integer = 0 To sessions.Count - 1
                        If i < names.Length Then sessions(i).Name = names(i)
                        cmdlet.WriteObject(sessions(i))
                    Next
                    Return r
                End If
                If sessions.Count = 0 Then Return r
                If command = "Enter-PSSession" Then
                    Dim rs As Runspace = sessions(0).Runspace
                    _closeOnPop(rs.InstanceId) = rs
                    Try
                        CType(cmdlet.Host, IHostSupportsInteractiveSession).PushRunspace(rs)
                    Catch ex As Exception
                        _closeOnPop.TryRemove(rs.InstanceId, Nothing)
                        rs.Dispose()
                        Throw
                    End Try
                    Return r
                End If
                ' Invoke-Command: the sessions last as long as the command, or its job.
                If Not bound.ContainsKey("AsJob") Then r._temporary.AddRange(sessions)
                For Each p As String In WSManParameters
                    bound.Remove(p)
                Next
                bound("Session") = sessions.ToArray()
            End If
            Dim cmd As CommandInfo = cmdlet.InvokeCommand.GetCommand("Microsoft.PowerShell.Core\" & command, CommandTypes.Cmdlet)
            Dim script As String = "param($cmd, $params) & $cmd @params"
            If command = "Invoke-Command" Then script &= " | Microsoft.PowerShell.Core\ForEach-Object { [PspPwshBridge.Remoting]::Tag($_) }"
            r._pipeline = ScriptBlock.Create(script).GetSteppablePipeline(cmdlet.MyInvocation.CommandOrigin, New Object() {cmd, bound})
            r._pipeline.Begin(cmdlet)
            Return r
        End Function

        Public Sub Process(ByVal input As Object)
            If _pipeline IsNot Nothing Then _pipeline.Process(input)
        End Sub

        Public Sub [End]()
            If _pipeline IsNot Nothing Then _pipeline.End()
        End Sub

        Public Sub Clean()
            If _pipeline IsNot Nothing Then _pipeline.Dispose()
            For Each s As PSSession In _temporary
                Dim name As String = Nothing
                _names.TryRemove(s.Runspace.InstanceId, name)
                s.Runspace.Dispose()
            Next
            _temporary.Clear()
        End Sub

        ''' <summary>Output of a session carries the computer name as it was given.</summary>
        Public Shared Function Tag(ByVal item As PSObject) As PSObject
            If item Is Nothing Then Return Nothing
            Dim id As PSPropertyInfo = item.Properties("RunspaceId")
            Dim computer As PSPropertyInfo = item.Properties("PSComputerName")
            Dim name As String = Nothing
            If id IsNot Nothing AndAlso computer IsNot Nothing AndAlso TypeOf id.Value Is Guid AndAlso _names.TryGetValue(CType(id.Value, Guid), name) Then computer.Value = name
            Return item
        End Function

        ''' <summary>
        ''' A session on this machine for the computer name, with the command's host (in the session
        ''' repository if asked), or Nothing with the reason the computer can't be reached.
        ''' </summary>
        Private Shared Function Connect(ByVal computer As String, ByVal cmdlet As PSCmdlet, ByVal keep As Boolean, ByRef reason As String) As PSSession
            Try
                If Not IsThisComputer(computer) Then
                    reason = Text("WSManClientDllNotAvailable")
                    Return Nothing
                End If
            Catch ex As Sockets.SocketException
                reason = ex.Message
                Return Nothing
            End Try
            ' The out-of-process runspace's connection, opened with a host so that prompts reach the user.
            Dim rs As Runspace = RunspaceFactory.CreateRunspace(cmdlet.Host, RunspaceFactory.CreateOutOfProcessRunspace(Nothing).ConnectionInfo)
            rs.Open()
            _names(rs.InstanceId) = computer
            Dim create As MethodInfo = GetType(PSSession).GetMethod("Create", New Type() {GetType(Runspace), GetType(String), GetType(PSCmdlet)})
            Return CType(create.Invoke(Nothing, New Object() {rs, "Process", If(keep, cmdlet, Nothing)}), PSSession)
        End Function

        ''' <summary>Whether the name resolves to a loopback address or to an address of this machine.</summary>
        Private Shared Function IsThisComputer(ByVal computer As String) As Boolean
            Dim own As New HashSet(Of IPAddress)(NetworkInterface.GetAllNetworkInterfaces().SelectMany(Function(n) n.GetIPProperties().UnicastAddresses.Select(Function(u) u.Address)))
            Return Dns.GetHostAddresses(computer).Any(Function(a) IPAddress.IsLoopback(a) OrElse own.Contains(a))
        End Function

        ''' <summary>The error PowerShell gives when it can't connect to a computer.</summary>
        Private Shared Function ConnectionError(ByVal command As String, ByVal computer As String, ByVal reason As String) As ErrorRecord
            Dim message As String = Text("TroubleShootingHelpTopic", Text("ConnectExCallBackError", computer, reason))
            Dim ex As New PSRemotingTransportException(message)
            If command = "Enter-PSSession" Then Return New ErrorRecord(ex, "CreateRemoteRunspaceFailed", ErrorCategory.InvalidArgument, computer)
            Dim record As New ErrorRecord(ex, If(command = "New-PSSession", "PSSessionOpenFailed", "PSSessionStateBroken"), ErrorCategory.OpenError, computer)
            record.ErrorDetails = New ErrorDetails("[" & computer & "] " & message)
            Return record
        End Function

        ''' <summary>A text of pwsh's own remoting messages.</summary>
        Private Shared Function Text(ByVal name As String, ByVal ParamArray args As Object()) As String
            Dim strings As Type = GetType(PSObject).Assembly.GetType("RemotingErrorIdStrings")
            Dim template As String = CStr(strings.GetProperty(name, BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic).GetValue(Nothing, Nothing))
            Return String.Format(Globalization.CultureInfo.CurrentCulture, template, args)
        End Function

        ''' <summary>A runspace the host pushes: the number the program will run its pipelines by, and the computer name to show.</summary>
        Friend Shared Function Pushed(ByVal runspace As Runspace, ByRef computer As String) As Integer
            Dim n As Integer = Interlocked.Increment(_lastPushed)
            _pushed(n) = runspace
            If Not _names.TryGetValue(runspace.InstanceId, computer) Then computer = runspace.ConnectionInfo.ComputerName
            Return n
        End Function

        ''' <summary>The pushed runspace of that number (it may have been closed since).</summary>
        Friend Shared Function PushedRunspace(ByVal n As Integer) As Runspace
            Dim rs As Runspace = Nothing
            If Not _pushed.TryGetValue(n, rs) Then Throw New PSInvalidOperationException("There is no remote session " & n & ".")
            Return rs
        End Function

        ''' <summary>A runspace the host left: one Enter-PSSession opened is closed once the running pipeline has ended.</summary>
        Friend Shared Sub Popped(ByVal runspace As Runspace)
            Dim rs As Runspace = Nothing
            If _closeOnPop.TryRemove(runspace.InstanceId, rs) Then _left.Enqueue(rs)
        End Sub

        Friend Shared Sub CloseLeft()
            Dim rs As Runspace = Nothing
            While _left.TryDequeue(rs)
                Dim name As String = Nothing
                _names.TryRemove(rs.InstanceId, name)
                rs.Dispose()
            End While
        End Sub
    End Class
End Namespace
