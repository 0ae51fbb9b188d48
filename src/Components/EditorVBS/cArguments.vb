' Describes one argument of a routine: its name, token text, default value, variable type, and the
' ByVal, Optional and ParamArray flags. It also carries details of the enclosing routine, namely
' its line, scope, scope name, argument count and function type, plus a GUID and GUID name. Every
' property is a plain getter and setter, so any meaning of the numbers comes from the callers.
Namespace Components.EditorVBS
<DoNotObfuscate()>  _
Class cArguments
    ''' <summary>
    ''' tag has no property and is never read inside the class.
    ''' </summary>
    Private tag As String
    Private p_tokentext As String
    ''' <summary>
    ''' The Long fields have no initializer and start at 0.
    ''' </summary>
    Private p_line As Long
    Private p_scope As Long
    Private p_scopename As String
    ''' <summary>
    ''' The Boolean flags start False, so an argument counts as required, not ByVal and not a
    ''' ParamArray until a caller sets them.
    ''' </summary>
    Private p_paramArray As Boolean
    Private p_argcount As Long
    Private p_functype As Long
    Private p_isOptional As Boolean
    Private p_isByVal As Boolean
    ''' <summary>
    ''' The String fields start as Nothing rather than "", so callers should check for Nothing
    ''' before using them.
    ''' </summary>
    Private p_name As String
    Private p_vartype As Long
    Private p_guid As String
    Private p_guidname As String
    Private p_default As String

    <DoNotObfuscate()> _
    Public Property isByVal() As Boolean
        Get
            Return p_isByVal
        End Get
        Set(ByVal value As Boolean)
            p_isByVal = value
        End Set
    End Property

    <DoNotObfuscate()> _
    Public Property isParamArray() As Boolean
        Get
            Return p_paramArray
        End Get
        Set(ByVal value As Boolean)
            p_paramArray = value
        End Set
    End Property

    <DoNotObfuscate()> _
    Public Property isOptional() As Boolean
        Get
            Return p_isOptional
        End Get
        Set(ByVal value As Boolean)
            p_isOptional = value
        End Set
    End Property

    <DoNotObfuscate()> _
    Public Property FuncType() As Long
        Get
            Return p_functype
        End Get
        Set(ByVal value As Long)
            p_functype = value
        End Set
    End Property

    <DoNotObfuscate()> _
    Public Property ArgCount() As Long
        Get
            Return p_argcount
        End Get
        Set(ByVal value As Long)
            p_argcount = value
        End Set
    End Property

    <DoNotObfuscate()> _
    Public Property VarType() As Long
        Get
            Return p_vartype
        End Get
        Set(ByVal value As Long)
            p_vartype = value
        End Set
    End Property

    <DoNotObfuscate()> _
    Public Property Name() As String
        Get
            Return p_name
        End Get
        Set(ByVal value As String)
            p_name = value
        End Set
    End Property

    <DoNotObfuscate()> _
    Public Property DefaultValue() As String
        Get
            Return p_default
        End Get
        Set(ByVal value As String)
            p_default = value
        End Set
    End Property

    <DoNotObfuscate()> _
    Public Property GUID() As String
        Get
            Return p_guid
        End Get
        Set(ByVal value As String)
            p_guid = value
        End Set
    End Property

    <DoNotObfuscate()> _
    Public Property GUIDName() As String
        Get
            Return p_guidname
        End Get
        Set(ByVal value As String)
            p_guidname = value
        End Set
    End Property

    <DoNotObfuscate()> _
    Public Property Line() As Long
        Get
            Return p_line
        End Get
        Set(ByVal value As Long)
            p_line = value
        End Set
    End Property

    <DoNotObfuscate()> _
    Public Property Scope() As Long
        Get
            Return p_scope
        End Get
        Set(ByVal value As Long)
            p_scope = value
        End Set
    End Property

    <DoNotObfuscate()> _
    Public Property ScopeName() As String
        Get
            Return p_scopename
        End Get
        Set(ByVal value As String)
            p_scopename = value
        End Set
    End Property

    <DoNotObfuscate()> _
    Public Property TokenText() As String
        Get
            Return p_tokentext
        End Get
        Set(ByVal value As String)
            p_tokentext = value
        End Set
    End Property

End Class
End Namespace
