' Result holder pairing a type library string with an error code; the class only stores what
' callers set.
Namespace Components.EditorVBS
<DoNotObfuscate()>  _
Class GetTypeLibInfo
    <DoNotObfuscate()> _
    Public Enum errCodes
        err_no_error
        err_no_interface
        err_interface_not_found_in_tlib
        err_deep_search_req
    End Enum

    Private p_typelib As String = ""
    ''' <summary>
    ''' ErrorCode is a plain Integer rather than errCodes. Its default of 0 equals err_no_error, the
    ''' first enum member.
    ''' </summary>
    Private p_error As Integer = 0

    Public Property ErrorCode() As Integer
        Get
            Return p_error
        End Get
        Set(ByVal value As Integer)
            p_error = value
        End Set
    End Property

    Public Property Typelib() As String
        Get
            Return p_typelib
        End Get
        Set(ByVal value As String)
            p_typelib = value
        End Set
    End Property
End Class
End Namespace
