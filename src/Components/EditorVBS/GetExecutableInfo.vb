' Result holder for an executable lookup, with a CLSID, an executable path, a server flag and an
' error code. Callers fill it and read it back; the class itself does no lookup.
Namespace Components.EditorVBS
<DoNotObfuscate()>  _
Class GetExecutableInfo
    ''' <summary>
    ''' err_no_error is the default; the other codes say whether the CLSID was missing, the
    ''' executable was missing, or the executable does not exist.
    ''' </summary>
    <DoNotObfuscate()> _
    Public Enum errCodes
        err_no_error
        err_no_clsid
        err_no_exec
        err_exec_does_not_exist
    End Enum

    ''' <summary>
    ''' The strings start as "" rather than Nothing, so an unset value can be compared without a
    ''' null check.
    ''' </summary>
    Private p_clsid As String = ""
    Private p_exec As String = ""
    Private p_isServer As Boolean = False
    Private p_error As errCodes = errCodes.err_no_error


    Public Property ErrorCode() As errCodes
        Get
            Return p_error
        End Get
        Set(ByVal value As errCodes)
            p_error = value
        End Set
    End Property

    Public Property CLSID() As String
        Get
            Return p_clsid
        End Get
        Set(ByVal value As String)
            p_clsid = value
        End Set
    End Property

    Public Property Executable() As String
        Get
            Return p_exec
        End Get
        Set(ByVal value As String)
            p_exec = value
        End Set
    End Property

    Public Property isServer() As Boolean
        Get
            Return p_isServer
        End Get
        Set(ByVal value As Boolean)
            p_isServer = value
        End Set
    End Property
End Class
End Namespace
