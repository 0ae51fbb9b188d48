' Packages a collection of ISenseListEntry items with a replacement index, a last word and that
' word's length. All four are fixed by the constructor and exposed through read-only properties,
' so the wrapper itself cannot be changed after it is built.
Imports System
Imports System.Collections.ObjectModel
Imports System.Management.Automation

Namespace Components.CodeExpansion

    <Xenocode.Client.Attributes.DoNotObfuscate()> _
    Public Class ISenseResultWrapper

        ''' <summary>
        ''' The caller's collection reference is stored as is, and Entries returns that same object,
        ''' so changes made to it by either side are visible to both.
        ''' </summary>
        Private _results As Collection(Of ISenseListEntry)
        ''' <summary>
        ''' The only constructor overwrites all four fields, so these -1 and "" initializers never
        ''' reach a caller.
        ''' </summary>
        Private _ri As Integer = -1
        Private _lw As String = ""
        Private _lwl As Integer = -1

        ''' <summary>
        ''' lastwordlength is stored exactly as given and is not derived from lastword, so the class
        ''' does not check that the two agree.
        ''' </summary>
        Public Sub New(ByVal results As Collection(Of ISenseListEntry), ByVal replacementindex As Integer, ByVal lastword As String, ByVal lastwordlength As Integer)
            _results = results
            _ri = replacementindex
            _lw = lastword
            _lwl = lastwordlength
        End Sub


        Public ReadOnly Property Entries() As Collection(Of ISenseListEntry)
            Get
                Return _results
            End Get
        End Property

        Public ReadOnly Property ReplacementIndex() As Integer
            Get
                Return _ri
            End Get
        End Property

        Public ReadOnly Property LastWord() As String
            Get
                Return _lw
            End Get
        End Property

        Public ReadOnly Property LastWordLength() As Integer
            Get
                Return _lwl
            End Get
        End Property

    End Class

End Namespace
