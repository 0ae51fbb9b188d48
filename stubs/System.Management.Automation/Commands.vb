' Stand-in for the PowerShell engine (System.Management.Automation): command, module, debugger and
' completion information, rebuilt from what pwsh sends back.

Namespace System.Management.Automation

    <Flags()> Public Enum CommandTypes
        [Alias] = 1
        [Function] = 2
        Filter = 4
        Cmdlet = 8
        ExternalScript = 16
        Application = 32
        Script = 64
        Workflow = 128
        Configuration = 256
        All = 511
    End Enum

    ''' <summary>A command that pwsh knows (Get-Command).</summary>
    Public MustInherit Class CommandInfo
        Friend Sub New()
        End Sub
        ''' <summary>
        ''' Every property of this stub can be set from outside, but in PowerShell the name, command
        ''' type, definition, module name, module and parameter sets of a CommandInfo can only be
        ''' read.
        ''' </summary>
        Public Property Name() As String = ""
        Public Property CommandType() As CommandTypes
        Public Overridable Property Definition() As String = ""
        Public Property ModuleName() As String = ""
        Public Property [Module]() As PSModuleInfo
        Public Property ParameterSets() As ReadOnlyCollection(Of CommandParameterSetInfo) = New ReadOnlyCollection(Of CommandParameterSetInfo)(New List(Of CommandParameterSetInfo))
        Public Overrides Function ToString() As String
            Return Name
        End Function
    End Class

    Public Class CmdletInfo
        Inherits CommandInfo
        Friend Sub New()
        End Sub
        Public Property PSSnapIn() As PSSnapInInfo
    End Class

    Public Class FunctionInfo
        Inherits CommandInfo
        Friend Sub New()
        End Sub
    End Class

    Public Class AliasInfo
        Inherits CommandInfo
        Friend Sub New()
        End Sub
        Public Property ResolvedCommand() As CommandInfo
    End Class

    ''' <summary>Any other kind of command (application, script file ...).</summary>
    Friend Class OtherCommandInfo
        Inherits CommandInfo
    End Class

    Public Class CommandParameterSetInfo
        Friend Sub New()
        End Sub
        Public Property Name() As String = ""
        Public Property IsDefault() As Boolean
        Public Property Parameters() As ReadOnlyCollection(Of CommandParameterInfo) = New ReadOnlyCollection(Of CommandParameterInfo)(New List(Of CommandParameterInfo))
        Public Overrides Function ToString() As String
            Return Name
        End Function
    End Class

    Public Class CommandParameterInfo
        Friend Sub New()
        End Sub
        Public Property Name() As String = ""
        Public Property ParameterType() As Type
        Public Property IsMandatory() As Boolean
        Public Property HelpMessage() As String
        Public Property Position() As Integer = Integer.MinValue
        Public Property ValueFromPipeline() As Boolean
        Public Property ValueFromPipelineByPropertyName() As Boolean
    End Class

    Public Class PSModuleInfo
        Friend Sub New()
        End Sub
        Public Property Name() As String = ""
        Public Property Description() As String = ""
        Public Property ModuleBase() As String = ""
        Public Property Path() As String = ""
        Public Property Version() As Version = New Version(0, 0)
        Public Property PrivateData() As Object
        Public Overrides Function ToString() As String
            Return Name
        End Function
    End Class

    Public Class PSSnapInInfo
        Friend Sub New()
        End Sub
        Public Property Name() As String = ""
        Public Property Description() As String = ""
        Public Property ModuleName() As String = ""
        Public Property ApplicationBase() As String = ""
        Public Property AssemblyName() As String = ""
        Public Property Vendor() As String = ""
        Public Property Version() As Version = New Version(0, 0)
        Public Overrides Function ToString() As String
            Return Name
        End Function
    End Class

    Public Class ProviderInfo
        Friend Sub New()
        End Sub
        Public Property Name() As String = ""
        Public Property Description() As String = ""
        Public Property PSSnapIn() As PSSnapInInfo
        Public Overrides Function ToString() As String
            Return Name
        End Function
    End Class

    Public Enum SignatureStatus
        Valid = 0
        UnknownError = 1
        NotSigned = 2
        HashMismatch = 3
        NotTrusted = 4
        NotSupportedFileFormat = 5
        Incompatible = 6
    End Enum

    ''' <summary>The Authenticode signature of a file (Get/Set-AuthenticodeSignature).</summary>
    Public Class Signature
        Friend Sub New()
        End Sub
        Public Property Status() As SignatureStatus
        Public Property SignerCertificate() As Security.Cryptography.X509Certificates.X509Certificate2
        Public Property TimeStamperCertificate() As Security.Cryptography.X509Certificates.X509Certificate2
    End Class

    Public Enum CompletionResultType
        Text = 0
        History = 1
        Command = 2
        ProviderItem = 3
        ProviderContainer = 4
        [Property] = 5
        Method = 6
        ParameterName = 7
        ParameterValue = 8
        Variable = 9
        [Namespace] = 10
        Type = 11
        Keyword = 12
        DynamicKeyword = 13
    End Enum

    Public Class CompletionResult
        ''' <summary>
        ''' This stub takes any texts and any result type as they are given, but PowerShell's
        ''' constructor throws when the completion text, list item text or tooltip is null or empty,
        ''' or when the result type is out of range.
        ''' </summary>
        Public Sub New(ByVal completionText As String, ByVal listItemText As String, ByVal resultType As CompletionResultType, ByVal toolTip As String)
            Me.CompletionText = completionText
            Me.ListItemText = listItemText
            Me.ResultType = resultType
            Me.ToolTip = toolTip
        End Sub
        ''' <summary>
        ''' These can be set in this stub, but PowerShell's CompletionResult only lets them be read.
        ''' </summary>
        Public Property CompletionText() As String
        Public Property ListItemText() As String
        Public Property ResultType() As CompletionResultType
        Public Property ToolTip() As String
    End Class

    ''' <summary>What TabExpansion2 returns.</summary>
    Public Class CommandCompletion
        Friend Sub New()
        End Sub
        Public Property CompletionMatches() As Collection(Of CompletionResult) = New Collection(Of CompletionResult)
        Public Property ReplacementIndex() As Integer
        Public Property ReplacementLength() As Integer
    End Class

    ''' <summary>One frame of Get-PSCallStack.</summary>
    Public Class CallStackFrame
        Friend Sub New()
        End Sub
        Public Property ScriptName() As String
        Public Property ScriptLineNumber() As Integer
        Public Property InvocationInfo() As InvocationInfo
    End Class

    Public Enum VariableAccessMode
        Read = 0
        Write = 1
        ReadWrite = 2
    End Enum

    ''' <summary>A breakpoint of pwsh's debugger (Set-PSBreakpoint).</summary>
    Public MustInherit Class Breakpoint
        Friend Sub New()
        End Sub
        Public Property Id() As Integer
        Public Property Script() As String
        Public Property Enabled() As Boolean = True
        Public Property HitCount() As Integer
        Public Property Action() As ScriptBlock
    End Class

    Public Class LineBreakpoint
        Inherits Breakpoint
        Friend Sub New()
        End Sub
        Public Property Line() As Integer
        Public Property Column() As Integer
        Public Overrides Function ToString() As String
            Return String.Format("{0}:{1}", Script, Line)
        End Function
    End Class

    Public Class CommandBreakpoint
        Inherits Breakpoint
        Friend Sub New()
        End Sub
        Public Property Command() As String
        Public Overrides Function ToString() As String
            Return "Command breakpoint on '" & Command & "'"
        End Function
    End Class

    Public Class VariableBreakpoint
        Inherits Breakpoint
        Friend Sub New()
        End Sub
        Public Property Variable() As String
        Public Property AccessMode() As VariableAccessMode
        Public Overrides Function ToString() As String
            Return "Variable breakpoint on '$" & Variable & "'"
        End Function
    End Class

    Public Enum DebuggerResumeAction
        [Continue] = 0
        StepInto = 1
        StepOut = 2
        StepOver = 3
        [Stop] = 4
    End Enum

    Public Enum BreakpointUpdateType
        [Set] = 0
        Removed = 1
        Enabled = 2
        Disabled = 3
    End Enum

    Public Class BreakpointUpdatedEventArgs
        Inherits EventArgs
        Friend Sub New(ByVal breakpoint As Breakpoint, ByVal updateType As BreakpointUpdateType)
            Me.Breakpoint = breakpoint
            Me.UpdateType = updateType
        End Sub
        Public Property Breakpoint() As Breakpoint
        Public Property UpdateType() As BreakpointUpdateType
    End Class

    Public Class DebuggerStopEventArgs
        Inherits EventArgs
        Friend Sub New(ByVal invocationInfo As InvocationInfo, ByVal breakpoints As Collection(Of Breakpoint))
            Me.InvocationInfo = invocationInfo
            Me.Breakpoints = New ReadOnlyCollection(Of Breakpoint)(breakpoints)
        End Sub
        Public Property InvocationInfo() As InvocationInfo
        Public Property Breakpoints() As ReadOnlyCollection(Of Breakpoint)
        Public Property ResumeAction() As DebuggerResumeAction
    End Class

    ''' <summary>The debugger of a runspace: it reports pwsh's debugger stops and breakpoint changes.</summary>
    Public Class Debugger
        ''' <summary>
        ''' This stub is a concrete class that has only the two events, but PowerShell's Debugger is
        ''' abstract and also has methods for processing debugger commands and setting the resume
        ''' action.
        ''' </summary>
        Friend Sub New()
        End Sub
        Public Event DebuggerStop As EventHandler(Of DebuggerStopEventArgs)
        Public Event BreakpointUpdated As EventHandler(Of BreakpointUpdatedEventArgs)

        Friend Function OnDebuggerStop(ByVal e As DebuggerStopEventArgs) As Boolean
            If DebuggerStopEvent Is Nothing Then Return False
            RaiseEvent DebuggerStop(Me, e)
            Return True
        End Function

        Friend Sub OnBreakpointUpdated(ByVal e As BreakpointUpdatedEventArgs)
            RaiseEvent BreakpointUpdated(Me, e)
        End Sub
    End Class
End Namespace

Namespace Microsoft.PowerShell.Commands
    ''' <summary>One member that Get-Member lists.</summary>
    Public Class MemberDefinition
        Public Sub New(ByVal typeName As String, ByVal name As String, ByVal memberType As System.Management.Automation.PSMemberTypes, ByVal definition As String)
            Me.TypeName = typeName
            Me.Name = name
            Me.MemberType = memberType
            Me.Definition = definition
        End Sub
        Public Property TypeName() As String
        ''' <summary>
        ''' These can be set in this stub, but the properties of PowerShell's MemberDefinition can
        ''' only be read.
        ''' </summary>
        Public Property Name() As String
        Public Property MemberType() As System.Management.Automation.PSMemberTypes
        Public Property Definition() As String
        Public Overrides Function ToString() As String
            Return Definition
        End Function
    End Class

    ''' <summary>One entry of the session history (Get-History).</summary>
    Public Class HistoryInfo
        Friend Sub New()
        End Sub
        Public Property Id() As Long
        Public Property CommandLine() As String = ""
        Public Property ExecutionStatus() As System.Management.Automation.Runspaces.PipelineState
        Public Property StartExecutionTime() As DateTime
        Public Property EndExecutionTime() As DateTime
        Public Overrides Function ToString() As String
            Return CommandLine
        End Function
    End Class
End Namespace
