Imports System
Imports System.Management.Automation

Namespace Components.CodeExpansion

    <Xenocode.Client.Attributes.DoNotObfuscate()> _
    Public Class ISenseListEntry

        ''' <summary>
        ''' Name's backing field starts as an empty string, so an entry built without a name reads
        ''' "" rather than Nothing unless Nothing is passed in.
        ''' </summary>
        Private _entry As String = ""
        Public Property Name() As String
            Get
                Return _entry
            End Get
            Set(ByVal value As String)
                _entry = value
            End Set
        End Property

        ''' <summary>
        ''' Only the five-argument constructor or the setter fills Fullname, so callers should
        ''' expect "" on entries built any other way.
        ''' </summary>
        Private _fullentry As String = ""
        Public Property Fullname() As String
            Get
                Return _fullentry
            End Get
            Set(ByVal value As String)
                _fullentry = value
            End Set
        End Property

        Private _description As String = ""
        Public Property Description() As String
            Get
                Return _description
            End Get
            Set(ByVal value As String)
                _description = value
            End Set
        End Property

        ''' <summary>
        ''' The field is ISenseListEntryKind while the property exposes CompletionResultType; values
        ''' pass between them by conversion, so both types must give each kind the same number.
        ''' </summary>
        Private _kind As ISenseListEntryKind
        ''' <summary>
        ''' Reading returns the stored ISenseListEntryKind number as a CompletionResultType, and
        ''' writing stores the number it receives. The parameterless constructor never sets the
        ''' field, so Kind then reads as the member numbered 0.
        ''' </summary>
        Public Property Kind() As CompletionResultType
            Get
                Return _kind
            End Get
            Set(ByVal value As CompletionResultType)
                _kind = value
            End Set
        End Property

        ''' <summary>
        ''' -1 is the value left when no position is supplied; the three-argument and parameterless
        ''' constructors both keep it.
        ''' </summary>
        Private _position As Integer = -1
        Public Property Position() As Integer
            Get
                Return _position
            End Get
            Set(ByVal value As Integer)
                _position = value
            End Set
        End Property

        ''' <summary>
        ''' No constructor takes this value, so it stays "" until the setter is called after
        ''' construction.
        ''' </summary>
        Private _msdn As String = ""
        Public Property MSDN() As String
            Get
                Return _msdn
            End Get
            Set(ByVal value As String)
                _msdn = value
            End Set
        End Property

        ''' <summary>
        ''' Like MSDN, this flag is set only through its property; every constructor leaves it
        ''' False.
        ''' </summary>
        Private _isStatic As Boolean = False
        Public Property isStatic() As Boolean
            Get
                Return _isStatic
            End Get
            Set(ByVal value As Boolean)
                _isStatic = value
            End Set
        End Property

        ''' <summary>
        ''' Only this overload sets Fullname.
        ''' </summary>
        Public Sub New(ByVal name As String, ByVal fullname As String, ByVal description As String, ByVal kind As ISenseListEntryKind, ByVal position As Integer)
            ' The constructors take an ISenseListEntryKind, while the Kind setter takes a
            ' CompletionResultType, so the constructors and the setter each expect a different
            ' type.
            _entry = name
            _fullentry = fullname
            _description = description
            _kind = kind
            _position = position
        End Sub

        ''' <summary>
        ''' Fullname stays "".
        ''' </summary>
        Public Sub New(ByVal name As String, ByVal description As String, ByVal kind As ISenseListEntryKind, ByVal position As Integer)
            ' The fields are written directly, bypassing the property setters.
            _entry = name
            _description = description
            _kind = kind
            _position = position
        End Sub

        ''' <summary>
        ''' Fullname stays "" and Position stays -1.
        ''' </summary>
        Public Sub New(ByVal name As String, ByVal description As String, ByVal kind As ISenseListEntryKind)
            _entry = name
            _description = description
            _kind = kind
        End Sub

        ''' <summary>
        ''' Leaves every field at its default: empty strings, Position -1, isStatic False.
        ''' </summary>
        Public Sub New()
        End Sub

    End Class

End Namespace
