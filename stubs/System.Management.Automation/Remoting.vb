' Stand-in for the PowerShell engine: remote sessions. WinRM can't be had here; inside pwsh the
' bridge stands in for the remote endpoint of this machine (see Bridge/Remoting.vb): a session
' for a computer name that resolves to this machine runs in a separate pwsh. When a script enters
' such a session (Enter-PSSession), pwsh asks the host to push its runspace; here that runspace
' is a Runspace whose pipelines the runspace's pwsh runs in the remote session, handed to a host
' that supports interactive sessions.
Imports System.Management.Automation.Host
Imports System.Management.Automation.Runspaces
Imports System.Xml.Linq

Namespace System.Management.Automation.Host
    ''' <summary>A host that can enter a remote runspace (Enter-PSSession) and leave it (Exit-PSSession).</summary>
    Public Interface IHostSupportsInteractiveSession
        Sub PushRunspace(ByVal runspace As Runspace)
        Sub PopRunspace()
        ReadOnly Property IsRunspacePushed() As Boolean
        ReadOnly Property Runspace() As Runspace
    End Interface
End Namespace

Namespace System.Management.Automation.Runspaces
    ''' <summary>Where a remote runspace is connected: the computer name as the script gave it.</summary>
    Public NotInheritable Class RunspaceConnectionInfo
        Friend Sub New(ByVal computerName As String)
            Me.ComputerName = computerName
        End Sub
        Public ReadOnly Property ComputerName() As String
    End Class

    Partial Public Class Runspace
        Private _connection As RunspaceConnectionInfo
        Private _remoteId As Integer

        ''' <summary>A remote session of the runspace's pwsh (its number there), pushed onto the host.</summary>
        Friend Sub New(ByVal local As Runspace, ByVal remoteId As Integer, ByVal computerName As String)
            Me.New(local.Host, local.RunspaceConfiguration)
            _session = local.Session
            _remoteId = remoteId
            _connection = New RunspaceConnectionInfo(computerName)
            _state = New RunspaceStateInfo(RunspaceState.Opened, Nothing)
        End Sub

        ''' <summary>Nothing for a local runspace.</summary>
        Public ReadOnly Property ConnectionInfo() As RunspaceConnectionInfo
            Get
                Return _connection
            End Get
        End Property

        Friend ReadOnly Property RemoteId() As Integer
            Get
                Return _remoteId
            End Get
        End Property
    End Class
End Namespace

Namespace System.Management.Automation
    Partial Friend Class PwshSession
        ''' <summary>pwsh entered a remote session (number, computer name): the host pushes it.</summary>
        Private Sub PushRunspace(ByVal host As PSHost, ByVal args As List(Of XElement))
            Dim interactive As IHostSupportsInteractiveSession = TryCast(host, IHostSupportsInteractiveSession)
            If interactive Is Nothing Then Throw New HostException("The host does not support interactive remote sessions.")
            interactive.PushRunspace(New Runspace(_runspace, CInt(FromNode(args(0))), CStr(FromNode(args(1)))))
        End Sub

        Private Sub PopRunspace(ByVal host As PSHost)
            Dim interactive As IHostSupportsInteractiveSession = TryCast(host, IHostSupportsInteractiveSession)
            If interactive IsNot Nothing Then interactive.PopRunspace()
        End Sub
    End Class
End Namespace
