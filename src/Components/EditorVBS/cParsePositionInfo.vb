' Carries the result of a parse position lookup. It holds a Collection of data, an error code that
' starts as no_error, and an error text that starts empty.
Namespace Components.EditorVBS
<DoNotObfuscate()> Friend Class cParsePositionInfo

    ''' <summary>
    ''' This field stays Nothing until Data is assigned, so callers must handle Nothing.
    ''' </summary>
    Private p_collection As Collection
    Private p_errorcode As errorcodes = errorcodes.no_error
    Private p_data As String = ""

    Public Property ErrorData() As String
        Get
            ErrorData = p_data
        End Get
        Set(ByVal Value As String)
            p_data = Value
        End Set
    End Property

    ''' <summary>
    ''' The values are set explicitly. The zero value no_error matches the field's default.
    ''' </summary>
    <DoNotObfuscate()> Public Enum errorcodes

        no_error = 0
        no_with_block = 1
        no_parent = 2
        no_error_declare = 3

    End Enum

    Public Property ErrorCode() As errorcodes
        Get
            ErrorCode = p_errorcode
        End Get
        Set(ByVal Value As errorcodes)
            p_errorcode = Value
        End Set
    End Property

    Public Property Data() As Collection
        Get
            Data = p_collection
        End Get
        Set(ByVal Value As Collection)
            p_collection = Value
        End Set
    End Property
End Class

End Namespace
