' Result holder for a parsed directory path: the server, the ADsPath, an ADSI class name and an
' error code. Its strings start as "".
Namespace Components.EditorVBS
<DoNotObfuscate()>  _
Class cLDAPInfo
    ''' <summary>
    ''' no_error is the default; the other members say whether the moniker had the wrong case or was
    ''' incomplete, or the URL was invalid or had the wrong prefix.
    ''' </summary>
    <DoNotObfuscate()> _
    Public Enum errorcodes
        no_error
        moniker_case_wrong
        moniker_incomplete
        url_invalid
        url_wrong_prefix
    End Enum

    Private p_server As String = ""
    Private p_adspath As String = ""
    Private p_errorcode As errorcodes = errorcodes.no_error
    Private p_class As String = ""

    Public Property ADSIClass() As String
        Get
            Return p_class
        End Get
        Set(ByVal value As String)
            p_class = value
        End Set
    End Property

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

    Public Property ADsPath() As String
        Get
            Return p_adspath
        End Get
        Set(ByVal value As String)
            p_adspath = value
        End Set
    End Property

End Class
End Namespace
