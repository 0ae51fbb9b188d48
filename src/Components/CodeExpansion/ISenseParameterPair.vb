' Holds one parameter entry for completion: a value string, a position, a parameter name and an
' ISenseParameterType. All four are plain accessors with no logic.
Namespace Components.CodeExpansion

    <Xenocode.Client.Attributes.DoNotObfuscate()> _
    Friend Class ISenseParameterPair

        ''' <summary>
        ''' This field backs the Value property, not the parameter name, which is kept separately in
        ''' _parameter.
        ''' </summary>
        Private _name As String = ""
        Public Property Value() As String
            Get
                Return _name
            End Get
            Set(ByVal value As String)
                _name = value
            End Set
        End Property


        ''' <summary>
        ''' -1 is below any zero-based position, so a new pair reports that no position has been
        ''' assigned yet.
        ''' </summary>
        Private _position As Integer = -1
        Public Property Position() As Integer
            Get
                Return _position
            End Get
            Set(ByVal value As Integer)
                _position = value
            End Set
        End Property

        Private _parameter As String = ""
        Public Property Parameter() As String
            Get
                Return _parameter
            End Get
            Set(ByVal value As String)
                _parameter = value
            End Set
        End Property

        Private _type As ISenseParameterType
        Public Property ParameterType() As ISenseParameterType
            Get
                Return _type
            End Get
            Set(ByVal value As ISenseParameterType)
                _type = value
            End Set
        End Property

    End Class
End Namespace
