' Stand-in for the PowerShell engine (System.Management.Automation): the host classes the program
' subclasses. The scripts themselves run in pwsh; their host calls come back to these classes.
Imports System.Management.Automation.Runspaces

Namespace System.Management.Automation.Host

    ''' <summary>The host a runspace talks to. The program subclasses it.</summary>
    Public MustInherit Class PSHost
        Public MustOverride ReadOnly Property Name() As String
        Public MustOverride ReadOnly Property Version() As Version
        Public MustOverride ReadOnly Property InstanceId() As Guid
        Public MustOverride ReadOnly Property UI() As PSHostUserInterface
        Public MustOverride ReadOnly Property CurrentCulture() As Globalization.CultureInfo
        Public MustOverride ReadOnly Property CurrentUICulture() As Globalization.CultureInfo
        Public MustOverride Sub SetShouldExit(ByVal exitCode As Integer)
        Public MustOverride Sub EnterNestedPrompt()
        Public MustOverride Sub ExitNestedPrompt()
        Public MustOverride Sub NotifyBeginApplication()
        Public MustOverride Sub NotifyEndApplication()
    End Class

    ''' <summary>The user interface of a host: text output, prompts and the raw console.</summary>
    Public MustInherit Class PSHostUserInterface
        Public MustOverride ReadOnly Property RawUI() As PSHostRawUserInterface
        Public MustOverride Function ReadLine() As String
        Public MustOverride Function ReadLineAsSecureString() As Security.SecureString
        Public MustOverride Overloads Sub Write(ByVal value As String)
        Public MustOverride Overloads Sub Write(ByVal foregroundColor As ConsoleColor, ByVal backgroundColor As ConsoleColor, ByVal value As String)
        Public MustOverride Overloads Sub WriteLine(ByVal value As String)
        Public MustOverride Sub WriteErrorLine(ByVal value As String)
        Public MustOverride Sub WriteDebugLine(ByVal message As String)
        Public MustOverride Sub WriteProgress(ByVal sourceId As Long, ByVal record As ProgressRecord)
        Public MustOverride Sub WriteVerboseLine(ByVal message As String)
        Public MustOverride Sub WriteWarningLine(ByVal message As String)
        Public MustOverride Function Prompt(ByVal caption As String, ByVal message As String, ByVal descriptions As Collection(Of FieldDescription)) As Dictionary(Of String, PSObject)
        Public MustOverride Overloads Function PromptForCredential(ByVal caption As String, ByVal message As String, ByVal userName As String, ByVal targetName As String) As PSCredential
        Public MustOverride Overloads Function PromptForCredential(ByVal caption As String, ByVal message As String, ByVal userName As String, ByVal targetName As String, ByVal allowedCredentialTypes As PSCredentialTypes, ByVal options As PSCredentialUIOptions) As PSCredential
        Public MustOverride Function PromptForChoice(ByVal caption As String, ByVal message As String, ByVal choices As Collection(Of ChoiceDescription), ByVal defaultChoice As Integer) As Integer

        Public Overridable Overloads Sub WriteLine()
            WriteLine("")
        End Sub

        Public Overridable Overloads Sub WriteLine(ByVal foregroundColor As ConsoleColor, ByVal backgroundColor As ConsoleColor, ByVal value As String)
            Write(foregroundColor, backgroundColor, value & vbCrLf)
        End Sub
    End Class

    ''' <summary>The character-cell console under a host user interface.</summary>
    Public MustInherit Class PSHostRawUserInterface
        Public MustOverride Property ForegroundColor() As ConsoleColor
        Public MustOverride Property BackgroundColor() As ConsoleColor
        Public MustOverride Property CursorPosition() As Coordinates
        Public MustOverride Property WindowPosition() As Coordinates
        Public MustOverride Property CursorSize() As Integer
        Public MustOverride Property BufferSize() As Size
        Public MustOverride Property WindowSize() As Size
        Public MustOverride ReadOnly Property MaxWindowSize() As Size
        Public MustOverride ReadOnly Property MaxPhysicalWindowSize() As Size
        Public MustOverride ReadOnly Property KeyAvailable() As Boolean
        Public MustOverride Property WindowTitle() As String
        Public MustOverride Overloads Function ReadKey(ByVal options As ReadKeyOptions) As KeyInfo
        Public MustOverride Sub FlushInputBuffer()
        Public MustOverride Overloads Sub SetBufferContents(ByVal origin As Coordinates, ByVal contents As BufferCell(,))
        Public MustOverride Overloads Sub SetBufferContents(ByVal rectangle As Rectangle, ByVal fill As BufferCell)
        Public MustOverride Function GetBufferContents(ByVal rectangle As Rectangle) As BufferCell(,)
        Public MustOverride Sub ScrollBufferContents(ByVal source As Rectangle, ByVal destination As Coordinates, ByVal clip As Rectangle, ByVal fill As BufferCell)

        Public Overloads Function ReadKey() As KeyInfo
            Return ReadKey(ReadKeyOptions.IncludeKeyDown)
        End Function
    End Class

    Public Structure Coordinates
        Private _x, _y As Integer
        Public Sub New(ByVal x As Integer, ByVal y As Integer)
            _x = x : _y = y
        End Sub
        Public Property X() As Integer
            Get
                Return _x
            End Get
            Set(ByVal value As Integer)
                _x = value
            End Set
        End Property
        Public Property Y() As Integer
            Get
                Return _y
            End Get
            Set(ByVal value As Integer)
                _y = value
            End Set
        End Property
        Public Overrides Function ToString() As String
            Return _x & "," & _y
        End Function
        Public Shared Operator =(ByVal a As Coordinates, ByVal b As Coordinates) As Boolean
            Return a._x = b._x AndAlso a._y = b._y
        End Operator
        Public Shared Operator <>(ByVal a As Coordinates, ByVal b As Coordinates) As Boolean
            Return Not a = b
        End Operator
    End Structure

    Public Structure Size
        Private _w, _h As Integer
        Public Sub New(ByVal width As Integer, ByVal height As Integer)
            _w = width : _h = height
        End Sub
        Public Property Width() As Integer
            Get
                Return _w
            End Get
            Set(ByVal value As Integer)
                _w = value
            End Set
        End Property
        Public Property Height() As Integer
            Get
                Return _h
            End Get
            Set(ByVal value As Integer)
                _h = value
            End Set
        End Property
        Public Overrides Function ToString() As String
            Return _w & "," & _h
        End Function
    End Structure

    Public Structure Rectangle
        Private _l, _t, _r, _b As Integer
        ''' <summary>
        ''' Keeps any corners as given; the public Rectangle throws ArgumentException when right is
        ''' less than left or bottom is less than top.
        ''' </summary>
        Public Sub New(ByVal left As Integer, ByVal top As Integer, ByVal right As Integer, ByVal bottom As Integer)
            _l = left : _t = top : _r = right : _b = bottom
        End Sub
        Public Sub New(ByVal upperLeft As Coordinates, ByVal lowerRight As Coordinates)
            Me.New(upperLeft.X, upperLeft.Y, lowerRight.X, lowerRight.Y)
        End Sub
        Public Property Left() As Integer
            Get
                Return _l
            End Get
            Set(ByVal value As Integer)
                _l = value
            End Set
        End Property
        Public Property Top() As Integer
            Get
                Return _t
            End Get
            Set(ByVal value As Integer)
                _t = value
            End Set
        End Property
        Public Property Right() As Integer
            Get
                Return _r
            End Get
            Set(ByVal value As Integer)
                _r = value
            End Set
        End Property
        Public Property Bottom() As Integer
            Get
                Return _b
            End Get
            Set(ByVal value As Integer)
                _b = value
            End Set
        End Property
    End Structure

    Public Enum BufferCellType
        Complete = 0
        Leading = 1
        Trailing = 2
    End Enum

    Public Structure BufferCell
        Private _c As Char
        Private _fg, _bg As ConsoleColor
        Private _type As BufferCellType
        Public Sub New(ByVal character As Char, ByVal foreground As ConsoleColor, ByVal background As ConsoleColor, ByVal bufferCellType As BufferCellType)
            _c = character : _fg = foreground : _bg = background : _type = bufferCellType
        End Sub
        Public Property Character() As Char
            Get
                Return _c
            End Get
            Set(ByVal value As Char)
                _c = value
            End Set
        End Property
        Public Property ForegroundColor() As ConsoleColor
            Get
                Return _fg
            End Get
            Set(ByVal value As ConsoleColor)
                _fg = value
            End Set
        End Property
        Public Property BackgroundColor() As ConsoleColor
            Get
                Return _bg
            End Get
            Set(ByVal value As ConsoleColor)
                _bg = value
            End Set
        End Property
        Public Property BufferCellType() As BufferCellType
            Get
                Return _type
            End Get
            Set(ByVal value As BufferCellType)
                _type = value
            End Set
        End Property
    End Structure

    <Flags()> Public Enum ControlKeyStates
        RightAltPressed = &H1
        LeftAltPressed = &H2
        RightCtrlPressed = &H4
        LeftCtrlPressed = &H8
        ShiftPressed = &H10
        NumLockOn = &H20
        ScrollLockOn = &H40
        CapsLockOn = &H80
        EnhancedKey = &H100
    End Enum

    <Flags()> Public Enum ReadKeyOptions
        AllowCtrlC = 1
        NoEcho = 2
        IncludeKeyDown = 4
        IncludeKeyUp = 8
    End Enum

    Public Structure KeyInfo
        Private _vk As Integer
        Private _c As Char
        Private _state As ControlKeyStates
        Private _down As Boolean
        Public Sub New(ByVal virtualKeyCode As Integer, ByVal ch As Char, ByVal controlKeyState As ControlKeyStates, ByVal keyDown As Boolean)
            _vk = virtualKeyCode : _c = ch : _state = controlKeyState : _down = keyDown
        End Sub
        Public Property VirtualKeyCode() As Integer
            Get
                Return _vk
            End Get
            Set(ByVal value As Integer)
                _vk = value
            End Set
        End Property
        Public Property Character() As Char
            Get
                Return _c
            End Get
            Set(ByVal value As Char)
                _c = value
            End Set
        End Property
        Public Property ControlKeyState() As ControlKeyStates
            Get
                Return _state
            End Get
            Set(ByVal value As ControlKeyStates)
                _state = value
            End Set
        End Property
        Public Property KeyDown() As Boolean
            Get
                Return _down
            End Get
            Set(ByVal value As Boolean)
                _down = value
            End Set
        End Property
    End Structure

    ''' <summary>One field a host Prompt asks for.</summary>
    Public Class FieldDescription
        Private _name As String
        ''' <summary>
        ''' Keeps any name, null or empty included; the public FieldDescription throws
        ''' ArgumentException for a null or empty name.
        ''' </summary>
        Public Sub New(ByVal name As String)
            _name = name
        End Sub
        Public ReadOnly Property Name() As String
            Get
                Return _name
            End Get
        End Property
        Public Property Label() As String = ""
        Public Property HelpMessage() As String = ""
        Public Property ParameterTypeName() As String = "String"
        Public Property ParameterTypeFullName() As String = "System.String"
        Public Property IsMandatory() As Boolean = True
        Public Property DefaultValue() As PSObject
    End Class

    ''' <summary>One choice a host PromptForChoice offers.</summary>
    Public Class ChoiceDescription
        Private _label As String
        ''' <summary>
        ''' Neither constructor checks the label; the public ChoiceDescription throws
        ''' ArgumentException for a null or empty label.
        ''' </summary>
        Public Sub New(ByVal label As String)
            _label = label
        End Sub
        Public Sub New(ByVal label As String, ByVal helpMessage As String)
            _label = label
            Me.HelpMessage = helpMessage
        End Sub
        Public ReadOnly Property Label() As String
            Get
                Return _label
            End Get
        End Property
        Public Property HelpMessage() As String = ""
    End Class

    ''' <summary>An error of the host, for example a failed console call.</summary>
    Public Class HostException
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
        Public Sub New(ByVal message As String, ByVal innerException As Exception, ByVal errorId As String, ByVal errorCategory As ErrorCategory)
            MyBase.New(message, innerException)
            SetErrorRecord(New ErrorRecord(Me, errorId, errorCategory, Nothing))
        End Sub
    End Class
End Namespace
