Namespace Components.EditorSnapin
''' <summary>
''' Help texts of a COM member for the parameter info tip: one description per overload, and a
''' name and description per parameter. Overloads and parameters are looked up by the indexes the
''' tip passes; a text that is not there reads as "".
''' </summary>
Friend Class cMemberInfo
    Private _descriptions As New Dictionary(Of Integer, String)
    Private _parameters As New Dictionary(Of String, String)
    Private _parameterNames As New Dictionary(Of String, String)

    ''' <summary>
    ''' The description of an overload.
    ''' </summary>
    Default Friend ReadOnly Property Item(ByVal overload As Integer) As String
        Get
            If _descriptions.ContainsKey(overload) Then Return _descriptions(overload)
            Return ""
        End Get
    End Property

    ''' <summary>
    ''' The description of one parameter of an overload.
    ''' </summary>
    Friend ReadOnly Property Parameter(ByVal overload As Integer, ByVal index As Integer) As String
        Get
            Dim key As String = overload & ":" & index
            If _parameters.ContainsKey(key) Then Return _parameters(key)
            Return ""
        End Get
    End Property

    Friend ReadOnly Property ParameterName(ByVal overload As Integer, ByVal index As Integer) As String
        Get
            Dim key As String = overload & ":" & index
            If _parameterNames.ContainsKey(key) Then Return _parameterNames(key)
            Return ""
        End Get
    End Property
End Class
End Namespace
