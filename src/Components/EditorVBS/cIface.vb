' Pairs a CLSID with a file path. The CLSID property is backed by p_guid, and both values start as
' Nothing.
Namespace Components.EditorVBS
<DoNotObfuscate()>  _
Class cIface
    Private p_guid As String
    Private p_filepath As String

    <DoNotObfuscate()> _
    Public Property CLSID() As String
        Get
            Return p_guid
        End Get
        Set(ByVal value As String)
            p_guid = value
        End Set
    End Property

    <DoNotObfuscate()> _
    Public Property Path() As String
        Get
            Return p_filepath
        End Get
        Set(ByVal value As String)
            p_filepath = value
        End Set
    End Property
End Class
End Namespace
