' Records one token's text, a value string and the unique set of scope names it was added under.
' ScopeName reads that set back in sorted order as a single comma-separated string.
Imports Microsoft.VisualBasic
Imports System
Imports System.Collections
Imports System.Collections.Generic
Imports TracerX
Imports cs = PSP.Components.EditorVBS.EditorVBS_Consts
Imports ctok = PSP.Components.EditorVBS.EditorVBS_Consts.Tokenstatus
Imports System.Runtime.InteropServices

Namespace Components.EditorVBS
<DoNotObfuscate()> Friend Class cInternalClasses

    <DoNotObfuscate()> Friend Class cListInfo
        ''' <summary>
        ''' Walks the sorted keys and puts the separator before every name but the first. For
        ''' example, adding "b" then "a" yields "a, b". An empty list yields "".
        ''' </summary>
        Public ReadOnly Property ScopeName() As String
            Get
                Dim sep As String = ""
                Dim t As String = ""
                Dim lipos As String
                For Each lipos In p_scopelist.Keys
                    t = t & sep & lipos
                    sep = ", "
                Next
                ScopeName = t
            End Get
        End Property
        Private p_tokentext As String
        ''' <summary>
        ''' Each scope name is stored as both key and value, and the key order decides the order in
        ''' ScopeName.
        ''' </summary>
        Private p_scopelist As New System.Collections.SortedList()
        Private p_value As String

        Public Sub Add(ByVal text As String)
            ' Duplicate names are skipped, because SortedList.Add throws when a key already
            ' exists.
            If p_scopelist.ContainsKey(text) = False Then

                p_scopelist.Add(text, text)
            End If
        End Sub

 
        Public Property TokenText() As String
            Get
                TokenText = p_tokentext
            End Get
            Set(ByVal Value As String)
                p_tokentext = Value
            End Set
        End Property


        Public Property VarValue() As String
            Get
                VarValue = p_value
            End Get
            Set(ByVal Value As String)
                p_value = Value
            End Set
        End Property


    End Class

End Class
End Namespace
