' Result holder for a checked WQL query: an error code that defaults to NoError and the WMI class
' name, which starts as Nothing.
Namespace Components.EditorVBS
<DoNotObfuscate()>  _
Class cWQLInfo
    ''' <summary>
    ''' The codes say whether the query lacked SELECT, lacked FROM, had no WMI class, or had an
    ''' invalid one.
    ''' </summary>
    <DoNotObfuscate()> _
    Public Enum EnumErrors
        NoError
        NoSelect
        NoFrom
        NoWMIClass
        InvalidWMIClass
    End Enum

    Private p_errorcode As EnumErrors = EnumErrors.NoError
    Private p_wmiclass As String

    Public Property ErrorCode() As EnumErrors
        Get
            Return p_errorcode
        End Get
        Set(ByVal value As EnumErrors)
            p_errorcode = value
        End Set
    End Property

    Public Property WMIClass() As String
        Get
            Return p_wmiclass
        End Get
        Set(ByVal value As String)
            p_wmiclass = value
        End Set
    End Property

End Class
End Namespace
