' Stand-in for the PowerShell engine (System.Management.Automation): errors. Errors that pwsh
' reports are rebuilt here as ErrorRecords and exceptions.

Namespace System.Management.Automation

    Public Enum ErrorCategory
        NotSpecified = 0
        OpenError = 1
        CloseError = 2
        DeviceError = 3
        DeadlockDetected = 4
        InvalidArgument = 5
        InvalidData = 6
        InvalidOperation = 7
        InvalidResult = 8
        InvalidType = 9
        MetadataError = 10
        NotImplemented = 11
        NotInstalled = 12
        ObjectNotFound = 13
        OperationStopped = 14
        OperationTimeout = 15
        SyntaxError = 16
        ParserError = 17
        PermissionDenied = 18
        ResourceBusy = 19
        ResourceExists = 20
        ResourceUnavailable = 21
        ReadError = 22
        WriteError = 23
        FromStdErr = 24
        SecurityError = 25
        ProtocolError = 26
        ConnectionError = 27
        AuthenticationError = 28
        LimitsExceeded = 29
        QuotaExceeded = 30
        NotEnabled = 31
    End Enum

    Public Interface IContainsErrorRecord
        ReadOnly Property ErrorRecord() As ErrorRecord
    End Interface

    ''' <summary>Where a command or error sits in the script text.</summary>
    Public Class InvocationInfo
        Friend Sub New()
        End Sub
        Public Property ScriptName() As String = ""
        Public Property ScriptLineNumber() As Integer
        Public Property OffsetInLine() As Integer
        Public Property Line() As String = ""
        Public Property PositionMessage() As String = ""
        Public Property InvocationName() As String = ""
    End Class

    ''' <summary>The category pwsh gave an error.</summary>
    Friend Class ErrorCategoryInfo
        ''' <summary>
        ''' This stub is Friend and carries only the category, but PowerShell's ErrorCategoryInfo is
        ''' public and also gives the activity, the reason and the target name and type.
        ''' </summary>
        Friend Sub New(ByVal category As ErrorCategory)
            Me.Category = category
        End Sub
        Public Property Category() As ErrorCategory
    End Class

    ''' <summary>One error: the exception, its id, its category and where it happened.</summary>
    Public Class ErrorRecord
        Private _exception As Exception
        Private _id As String
        Private _target As Object
        Private _category As ErrorCategoryInfo
        Friend _toString As String

        Public Sub New(ByVal exception As Exception, ByVal errorId As String, ByVal errorCategory As ErrorCategory, ByVal targetObject As Object)
            If exception Is Nothing Then Throw New ArgumentNullException("exception")
            _exception = exception
            _id = If(errorId, "")
            _category = New ErrorCategoryInfo(errorCategory)
            _target = targetObject
        End Sub

        Friend Sub SetException(ByVal ex As Exception)
            _exception = ex
        End Sub
        Friend Sub SetCategoryInfo(ByVal info As ErrorCategoryInfo)
            _category = info
        End Sub

        Public ReadOnly Property Exception() As Exception
            Get
                Return _exception
            End Get
        End Property
        Public ReadOnly Property FullyQualifiedErrorId() As String
            Get
                Return _id
            End Get
        End Property
        ''' <summary>
        ''' This can be set from outside in this stub, but PowerShell's ErrorRecord.InvocationInfo
        ''' can only be read.
        ''' </summary>
        Public Property InvocationInfo() As InvocationInfo

        Public Overrides Function ToString() As String
            If _toString IsNot Nothing Then Return _toString
            Return _exception.Message
        End Function
    End Class

    ''' <summary>An error of the running script; carries its ErrorRecord.</summary>
    Public Class RuntimeException
        Inherits SystemException
        Implements IContainsErrorRecord
        Private _record As ErrorRecord

        Public Sub New()
            MyBase.New()
        End Sub
        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub
        Public Sub New(ByVal message As String, ByVal innerException As Exception)
            MyBase.New(message, innerException)
        End Sub
        Public Sub New(ByVal message As String, ByVal innerException As Exception, ByVal errorRecord As ErrorRecord)
            MyBase.New(message, innerException)
            _record = errorRecord
        End Sub

        Friend Sub SetErrorRecord(ByVal record As ErrorRecord)
            _record = record
        End Sub
        Friend ReadOnly Property HasErrorRecord() As Boolean
            Get
                Return _record IsNot Nothing
            End Get
        End Property

        Public Overridable ReadOnly Property ErrorRecord() As ErrorRecord Implements IContainsErrorRecord.ErrorRecord
            Get
                ' The record made here holds this exception itself, but PowerShell's
                ' RuntimeException wraps itself in a ParentContainsErrorRecordException for the
                ' record it makes.
                If _record Is Nothing Then _record = New ErrorRecord(Me, Me.GetType().Name, ErrorCategory.NotSpecified, Nothing)
                Return _record
            End Get
        End Property
    End Class

    ''' <summary>A syntax error found by pwsh's parser.</summary>
    Public Class ParseException
        Inherits RuntimeException
        Public Sub New()
            MyBase.New()
        End Sub
        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub
        Public Sub New(ByVal message As String, ByVal innerException As Exception)
            MyBase.New(message, innerException)
        End Sub
    End Class

    ''' <summary>A syntax error that only says the text ends too early.</summary>
    Public Class IncompleteParseException
        Inherits ParseException
        Public Sub New()
            MyBase.New()
        End Sub
        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub
        Public Sub New(ByVal message As String, ByVal innerException As Exception)
            MyBase.New(message, innerException)
        End Sub
    End Class

    ''' <summary>The pipeline was stopped.</summary>
    Public Class PipelineStoppedException
        Inherits RuntimeException
        Public Sub New()
            MyBase.New("The pipeline has been stopped.")
        End Sub
        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub
    End Class

    ''' <summary>Input was written to a pipeline that has already ended.</summary>
    Public Class PipelineClosedException
        Inherits RuntimeException
        Public Sub New()
            MyBase.New("The pipeline has already been closed.")
        End Sub
        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub
    End Class
End Namespace
