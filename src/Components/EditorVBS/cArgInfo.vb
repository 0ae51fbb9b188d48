' Describes a call site: the token of the called method, the token of one argument, the argument's
' position and offset, and flags for assignment and member-list display. The class only stores
' these values.
Namespace Components.EditorVBS
<DoNotObfuscate()>  _
Class cArgInfo
    Private p_tokencall As ActiproSoftware.SyntaxEditor.TokenBase
    Private p_tokenarg As ActiproSoftware.SyntaxEditor.TokenBase
    Private p_arg As Integer
    Private p_assign As Boolean = False
    Private p_offset As Integer = 0
    Private p_show As Boolean = False

    ''' <summary>
    ''' isMemberlist is backed by p_show, which starts False.
    ''' </summary>
    Public Property isMemberlist() As Boolean
        Get
            Return p_show
        End Get
        Set(ByVal value As Boolean)
            p_show = value
        End Set
    End Property

    Public Property Offset() As Integer
        Get
            Return p_offset
        End Get
        Set(ByVal value As Integer)
            p_offset = value
        End Set
    End Property

    Public Property isAssignment() As Boolean
        Get
            Return p_assign
        End Get
        Set(ByVal value As Boolean)
            p_assign = value
        End Set
    End Property

    Public Property MethodToken() As ActiproSoftware.SyntaxEditor.TokenBase
        Get
            Return p_tokencall
        End Get
        Set(ByVal value As ActiproSoftware.SyntaxEditor.TokenBase)
            p_tokencall = value
        End Set
    End Property

    Public Property ArgumentToken() As ActiproSoftware.SyntaxEditor.TokenBase
        Get
            Return p_tokenarg
        End Get
        Set(ByVal value As ActiproSoftware.SyntaxEditor.TokenBase)
            p_tokenarg = value
        End Set
    End Property

    ''' <summary>
    ''' Exposed as Long but stored as Integer through CInt, so a value outside the Integer range
    ''' throws OverflowException on set.
    ''' </summary>
    Public Property ArgPosition() As Long
        Get
            Return p_arg
        End Get
        Set(ByVal value As Long)
            p_arg = CInt(value)
        End Set
    End Property

End Class

End Namespace
