' Checks PowerShell script text for syntax errors in three ways: tokenizing it with PSParser,
' compiling it as a script block in a shared runspace, or calling the engine's non-public
' ParseScriptBlock through reflection. All state is shared. The runspace and its EngineIntrinsics
' are created on the first ParseCode2 call, and the reflected method and engine instance on the
' first ParseCode1 call; later calls reuse them. ParseCode returns the tokenizer's error
' collection, while the other two return the parse exception or Nothing. DummyHost supplies the
' PSHost that the engine constructor requires, with no-op prompts and no user interface.
Imports System.Reflection
Imports System.Management.Automation.PSParser
Imports System.Management.Automation
Imports System.Management.Automation.Runspaces


Namespace Components.CodeExpansion
Friend Class Parser

#Region "  Class Variables  "

    ' private class variables for maintaining state
    Private Shared parseEngine As MethodInfo
    ''' <summary>
    ''' The AutomationEngine instance that parseEngine is invoked on. It is typed Object because its
    ''' type is not public.
    ''' </summary>
    Private Shared PSEngine As Object
    ''' <summary>
    ''' Opened once by ParseCode2 and left open, so later calls skip runspace setup.
    ''' </summary>
    Private Shared parserunspace As Runspace
    ''' <summary>
    ''' Taken from the runspace's executioncontext variable. Its InvokeCommand compiles script
    ''' blocks without running them.
    ''' </summary>
    Private Shared ei As EngineIntrinsics

#End Region


    ''' <summary>
    ''' Empty text gives Nothing rather than an empty collection. Otherwise the result is whatever
    ''' error collection Tokenize reports.
    ''' </summary>
    Friend Shared Function ParseCode(ByVal text As String) As Collections.ObjectModel.Collection(Of PSParseError)
        If text = "" Then
            Return Nothing
        End If

        'Parse the Selected Text
        Dim parseErrors As Collections.ObjectModel.Collection(Of PSParseError) = Nothing
        ' Tokenize fills parseErrors through its ByRef parameter. The tokens are not used; only
        ' the errors are returned.
        Dim tokens As Collections.ObjectModel.Collection(Of PSToken) = Tokenize(text, parseErrors)
        Return parseErrors
    End Function

    Friend Shared Function ParseCode2(ByVal text As String) As RuntimeException

        If text = "" Then
            Return Nothing
        End If

        ' Lazy setup: the first call pays for creating and opening the runspace, and every later
        ' call reuses it.
        If parserunspace Is Nothing Then
            parserunspace = RunspaceFactory.CreateRunspace()
            parserunspace.Open()
            ei = CType(parserunspace.SessionStateProxy.GetVariable("executioncontext"), EngineIntrinsics)
        End If
        Try
            ' NewScriptBlock parses the text without executing it, so a syntax error surfaces here
            ' as an exception.
            Dim ScriptBlock As ScriptBlock = ei.InvokeCommand.NewScriptBlock(text)
        Catch ex As Exception
            Return CType(ex, RuntimeException)

        End Try
        Return Nothing

    End Function

    ''' <summary>
    ''' Unlike the other two methods, empty text is not special-cased here; it is passed straight to
    ''' ParseScriptBlock.
    ''' </summary>
    Friend Shared Function ParseCode1(ByVal text As String) As RuntimeException

        If parseEngine Is Nothing Then InitParseEngine()
        Dim result As RuntimeException = Nothing
        Try
            Try
                ' Reflection wraps anything the method throws in a TargetInvocationException. The
                ' inner catch rethrows the InnerException so the outer handlers see the real type:
                ' a RuntimeException is returned, and any other exception yields Nothing.
                parseEngine.Invoke(PSEngine, New Object() {text})
            Catch e As Exception
                ' Throw parse exceptions and others
                Throw e.InnerException
            End Try
        Catch e As RuntimeException
            result = e
        Catch e As Exception
            ' Parse exceptions expected, other exceptions ignored
            result = Nothing
        End Try
        Return result
    End Function

    ' Create a PS engine object this way so that we have easy access to the InnerException
    ' when the parse Method throws an Exception (rather than a TargetInvocationException)
    Private Shared Sub InitParseEngine()
        ' Get the assembly and types so we can use reflection to
        ' access protected interal classes
        Dim psObj As PSObject = New PSObject
        ' The assembly containing PSObject is the one that also holds the non-public engine types
        ' looked up below.
        Dim asm As [Assembly] = [Assembly].GetAssembly(psObj.GetType())

        ' Create a dummy runspace

        Dim currentRunspace As Runspace
        ' This runspace is never opened; it only supplies the RunspaceConfiguration argument for
        ' the engine constructor.
        currentRunspace = RunspaceFactory.CreateRunspace(RunspaceConfiguration.Create())



        ' Create an engine instance

        Dim psAutomationEngineType As System.Type = asm.GetType("System.Management.Automation.AutomationEngine")
        Dim psHostType As System.Type = asm.GetType("System.Management.Automation.Host.PSHost")
        Dim psRunspaceConfigurationType As System.Type = asm.GetType("System.Management.Automation.Runspaces.RunspaceConfiguration")
        ' Looks among non-public instance constructors for the exact (PSHost,
        ' RunspaceConfiguration) signature.
        Dim psAutomationEngineCtor As ConstructorInfo = psAutomationEngineType.GetConstructor( _
            BindingFlags.NonPublic Or BindingFlags.Instance, Nothing, New Type() {psHostType, psRunspaceConfigurationType}, Nothing)
        PSEngine = psAutomationEngineCtor.Invoke(New Object() {New DummyHost(), currentRunspace.RunspaceConfiguration})

        ' Find the ParseScriptBlock Method

        parseEngine = psAutomationEngineType.GetMethod("ParseScriptBlock", BindingFlags.NonPublic Or BindingFlags.Instance, Nothing, _
        New Type() {System.Type.GetType("System.String")}, New ParameterModifier() {})
    End Sub

End Class


' dummy PSHost class to give to PSEngine creation
Friend Class DummyHost
    Inherits System.Management.Automation.Host.PSHost

    Public Overrides ReadOnly Property CurrentCulture() As System.Globalization.CultureInfo
        Get
            ' Both culture properties mirror the calling thread, so the engine formats text as the
            ' host application does.
            Return System.Threading.Thread.CurrentThread.CurrentCulture
        End Get
    End Property

    Public Overrides ReadOnly Property CurrentUICulture() As System.Globalization.CultureInfo
        Get
            Return System.Threading.Thread.CurrentThread.CurrentUICulture
        End Get
    End Property

    ''' <summary>
    ''' The prompt and notification members are no-ops because this host never runs commands
    ''' interactively.
    ''' </summary>
    Public Overrides Sub EnterNestedPrompt()
    End Sub

    Public Overrides Sub ExitNestedPrompt()
    End Sub

    Public Overrides Sub NotifyBeginApplication()
    End Sub

    Public Overrides Sub NotifyEndApplication()
    End Sub

    Public Overrides Sub SetShouldExit(ByVal exitCode As Integer)
    End Sub

    Public Overrides ReadOnly Property Name() As String
        Get
            Return "DummyHost"
        End Get
    End Property

    ''' <summary>
    ''' No user interface is offered to the engine.
    ''' </summary>
    Public Overrides ReadOnly Property UI() As System.Management.Automation.Host.PSHostUserInterface
        Get
            Return Nothing
        End Get
    End Property

    Public Overrides ReadOnly Property Version() As System.Version
        Get
            Return Nothing
        End Get
    End Property

    Public Overrides ReadOnly Property InstanceId() As System.Guid
        Get
            ' A new Guid is generated on every read, so the value differs between calls.
            Return System.Guid.NewGuid()
        End Get
    End Property

End Class
End Namespace
