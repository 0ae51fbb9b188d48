' Stand-in for the PowerShell engine (System.Management.Automation): tokenizing and syntax checks,
' answered by pwsh's own parser.
Imports System.Management.Automation.Host
Imports System.Management.Automation.Runspaces

Namespace System.Management.Automation

    Public Enum PSTokenType
        Unknown = 0
        Command = 1
        CommandParameter = 2
        CommandArgument = 3
        Number = 4
        [String] = 5
        Variable = 6
        Member = 7
        LoopLabel = 8
        Attribute = 9
        Type = 10
        [Operator] = 11
        GroupStart = 12
        GroupEnd = 13
        Keyword = 14
        Comment = 15
        StatementSeparator = 16
        NewLine = 17
        LineContinuation = 18
        Position = 19
    End Enum

    ''' <summary>One token of script text.</summary>
    Public NotInheritable Class PSToken
        Friend Sub New()
        End Sub
        Public Property Content() As String
        Public Property Type() As PSTokenType
        Public Property Start() As Integer
        Public Property Length() As Integer
        Public Property StartLine() As Integer
        Public Property StartColumn() As Integer
    End Class

    ''' <summary>One syntax error with the token where it was found.</summary>
    Public NotInheritable Class PSParseError
        Friend Sub New(ByVal token As PSToken, ByVal message As String)
            Me.Token = token
            Me.Message = message
        End Sub
        Public Property Token() As PSToken
        Public Property Message() As String
    End Class

    ''' <summary>Tokenizes script text with pwsh's parser.</summary>
    Public NotInheritable Class PSParser
        Private Sub New()
        End Sub

        Public Shared Function Tokenize(ByVal script As String, ByRef errors As Collection(Of PSParseError)) As Collection(Of PSToken)
            Dim tokens As New Collection(Of PSToken)
            errors = New Collection(Of PSParseError)
            PwshSession.Tokenize(script, tokens, errors)
            Return tokens
        End Function

        ''' <summary>Throws the ParseException pwsh's parser gives for the text, if any.</summary>
        Friend Shared Sub ThrowOnParseError(ByVal script As String)
            Dim ex As Exception = PwshSession.CheckSyntax(script)
            If ex IsNot Nothing Then Throw ex
        End Sub
    End Class

    ''' <summary>The $ExecutionContext of a runspace.</summary>
    Public Class EngineIntrinsics
        Private _invoke As New CommandInvocationIntrinsics()
        Friend Sub New()
        End Sub
        Public ReadOnly Property InvokeCommand() As CommandInvocationIntrinsics
            Get
                Return _invoke
            End Get
        End Property
    End Class

    Public Class CommandInvocationIntrinsics
        Friend Sub New()
        End Sub
        ''' <summary>Parses the text; a syntax error is thrown as a ParseException.</summary>
        Public Function NewScriptBlock(ByVal scriptText As String) As ScriptBlock
            Return ScriptBlock.Create(scriptText)
        End Function
    End Class

    ''' <summary>The engine that parses scripts; reached by reflection with a host and a configuration.</summary>
    Friend Class AutomationEngine
        Friend Sub New(ByVal host As PSHost, ByVal runspaceConfiguration As RunspaceConfiguration)
        End Sub

        Friend Function ParseScriptBlock(ByVal script As String) As ScriptBlock
            Return ScriptBlock.Create(script)
        End Function
    End Class
End Namespace
