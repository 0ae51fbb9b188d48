''' <summary>
''' Carries a start offset and an end offset for a range. The constructor sets only the start. The
''' end keeps its initial value of 1000000 until EndOffset is assigned.
''' </summary>
Public Class Positioner

    Private _so As Integer = 1000000
    Private _eo As Integer = 1000000
    Public Sub New(ByVal startoffset As Integer)
        _so = startoffset
    End Sub

    Public Property EndOffset() As Integer
        Get
            Return _eo
        End Get
        Set(ByVal value As Integer)
            _eo = value
        End Set
    End Property


    Public Property StartOffset() As Integer
        Get
            Return _so
        End Get
        Set(ByVal value As Integer)
            _so = value
        End Set
    End Property
End Class
