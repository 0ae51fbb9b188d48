' Extends the library's breakpoint span indicator with one extra integer, psid, which callers can
' set and read.
Imports ActiproSoftware.SyntaxEditor

Public Class CustomBreakpointSpanIndicator
    Inherits BreakpointSpanIndicator

    Private _psid As Integer

    Public Property psid() As Integer
        Get
            Return _psid
        End Get
        Set(ByVal value As Integer)
            _psid = value
        End Set
    End Property

End Class
