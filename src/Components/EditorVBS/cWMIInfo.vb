' Result holder for a WMI path: the server, namespace, class, attributes and key, together with an
' error code. The class only stores what callers set.
Namespace Components.EditorVBS
<DoNotObfuscate()>  _
Class cWMIInfo
    ''' <summary>
    ''' The members match those of cLDAPInfo.errorcodes except attributes_incomplete and
    ''' catastrophic_failure, but the two enums are separate types and their values cannot be mixed
    ''' without a conversion.
    ''' </summary>
    <DoNotObfuscate()> _
    Public Enum errorcodes
        no_error
        attributes_incomplete
        moniker_incomplete
        url_invalid
        url_wrong_prefix
        catastrophic_failure
    End Enum

    ''' <summary>
    ''' Only the error code has an initializer. The string fields start as Nothing, unlike the ""
    ''' defaults in cLDAPInfo.
    ''' </summary>
    Private p_errorcode As errorcodes = errorcodes.no_error
    Private p_server As String
    Private p_namespace As String
    Private p_class As String
    Private p_attributes As String
    Private p_key As String

    Public Property ErrorCode() As errorcodes
        Get
            Return p_errorcode
        End Get
        Set(ByVal value As errorcodes)
            p_errorcode = value
        End Set
    End Property

    Public Property Server() As String
        Get
            Return p_server
        End Get
        Set(ByVal value As String)
            p_server = value
        End Set
    End Property

    Public Property WMINamespace() As String
        Get
            Return p_namespace
        End Get
        Set(ByVal value As String)
            p_namespace = value
        End Set
    End Property

    Public Property WMIClass() As String
        Get
            Return p_class
        End Get
        Set(ByVal value As String)
            p_class = value
        End Set
    End Property

    Public Property Attributes() As String
        Get
            Return p_attributes
        End Get
        Set(ByVal value As String)
            p_attributes = value
        End Set
    End Property

    Public Property Key() As String
        Get
            Return p_key
        End Get
        Set(ByVal value As String)
            p_key = value
        End Set
    End Property

End Class
End Namespace
