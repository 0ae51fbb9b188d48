' Gathers the state used when completing parameters for one cmdlet. This includes a two-level map
' of parameter sets, each holding CommandParameterInfo values by name. It also holds the
' parameters already present with integer values, the text being expanded, the chosen parameter
' info, exception names, the current parameter and the cmdlet name. The properties are plain
' accessors with no logic, so callers fill and read them.
Imports System
Imports System.Collections.Generic
Imports System.Management.Automation

Namespace Components.CodeExpansion

    <Xenocode.Client.Attributes.DoNotObfuscate()> _
    Friend Class ISenseCmdletParameters
        ''' <summary>
        ''' This map is created empty so callers can add to it at once. Both levels are sorted
        ''' dictionaries, so enumeration is ordered by key under the default string comparer, which
        ''' treats names that differ only in case as separate keys.
        ''' </summary>
        Private _psets As New SortedDictionary(Of String, SortedDictionary(Of String, CommandParameterInfo))
        Public Property ParameterSets() As SortedDictionary(Of String, SortedDictionary(Of String, CommandParameterInfo))
            Get
                Return _psets
            End Get
            Set(ByVal value As SortedDictionary(Of String, SortedDictionary(Of String, CommandParameterInfo)))
                _psets = value
            End Set
        End Property

        ''' <summary>
        ''' This field has no initializer, so ExistingParameters is Nothing until it is assigned,
        ''' unlike ParameterSets; callers must check before reading it.
        ''' </summary>
        Private _expars As SortedDictionary(Of String, Integer)
        Public Property ExistingParameters() As SortedDictionary(Of String, Integer)
            Get
                Return _expars
            End Get
            Set(ByVal value As SortedDictionary(Of String, Integer))
                _expars = value
            End Set
        End Property

        Private _expand As String = ""
        Public Property ExpandOn() As String
            Get
                Return _expand
            End Get
            Set(ByVal value As String)
                _expand = value
            End Set
        End Property

        ''' <summary>
        ''' ExpandWith also stays Nothing until it is set.
        ''' </summary>
        Private _expandProp As CommandParameterInfo
        Public Property ExpandWith() As CommandParameterInfo
            Get
                Return _expandProp
            End Get
            Set(ByVal value As CommandParameterInfo)
                _expandProp = value
            End Set
        End Property

        ''' <summary>
        ''' The default is Nothing, not an empty array, so any loop over Exceptions must check for
        ''' Nothing first.
        ''' </summary>
        Private _except() As String = Nothing
        Public Property Exceptions() As String()
            Get
                Return _except
            End Get
            Set(ByVal value As String())
                _except = value
            End Set
        End Property

        Private _curParam As String = ""
        Public Property CurrentParameter() As String
            Get
                Return _curParam
            End Get
            Set(ByVal value As String)
                _curParam = value
            End Set
        End Property

        Private _cmdlet As String = ""
        Public Property Cmdlet() As String
            Get
                Return _cmdlet
            End Get
            Set(ByVal value As String)
                _cmdlet = value
            End Set
        End Property

    End Class

End Namespace
