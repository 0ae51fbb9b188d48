Namespace Components.EditorVBS
''' <summary>
''' Strings start as "" rather than Nothing, and ErrorCode starts at no_error, so a new instance
''' reads as a successful, empty result.
''' </summary>
<DoNotObfuscate()>  _
Class cWinNTInfo
    ''' <summary>
    ''' The members take implicit Integer values in declaration order, so no_error is 0, which is
    ''' also what an unassigned errorcodes variable holds.
    ''' </summary>
    <DoNotObfuscate()> _
    Public Enum errorcodes
        no_error
        moniker_case_wrong
        moniker_incomplete
        url_invalid
        url_wrong_prefix
    End Enum

    Private p_class As String = ""
    Private p_url As String = ""
    Private p_hint As String = ""
    Private p_errorcode As errorcodes = errorcodes.no_error

    ''' <summary>
    ''' Nothing here ties ErrorCode to the other properties, so setting it leaves URL, Hint and
    ''' ADSIClass unchanged.
    ''' </summary>
    Public Property ErrorCode() As errorcodes
        Get
            Return p_errorcode
        End Get
        Set(ByVal value As errorcodes)
            p_errorcode = value
        End Set
    End Property

    Public Property URL() As String
        Get
            Return p_url
        End Get
        Set(ByVal value As String)
            ' The value is stored as given, with no check against the url_ codes, and assigning
            ' Nothing replaces the "" start value.
            p_url = value
        End Set
    End Property

    Public Property Hint() As String
        Get
            Return p_hint
        End Get
        Set(ByVal value As String)
            p_hint = value
        End Set
    End Property

    Public Property ADSIClass() As String
        Get
            Return p_class
        End Get
        Set(ByVal value As String)
            ' ADSIClass reads and writes p_class, whose name differs from the property's.
            p_class = value
        End Set
    End Property

End Class

End Namespace
