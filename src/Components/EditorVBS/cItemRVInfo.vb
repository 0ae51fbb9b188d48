' Holds a name, a type library string and a numeric variable type. The strings start as Nothing
' and VarType starts at 0.
Namespace Components.EditorVBS
<DoNotObfuscate()>  _
Class cItemRVInfo
    Private p_name As String
    Private p_typelib As String
    Private p_vartype As Long

    Public Property VarType() As Long
        Get
            Return p_vartype
        End Get
        Set(ByVal value As Long)
            p_vartype = value
        End Set
    End Property

    Public Property name() As String
        Get
            Return p_name
        End Get
        Set(ByVal value As String)
            p_name = value
        End Set
    End Property


    Public Property TypeLib() As String
        Get
            Return p_typelib
        End Get
        Set(ByVal value As String)
            p_typelib = value
        End Set
    End Property

End Class
End Namespace
