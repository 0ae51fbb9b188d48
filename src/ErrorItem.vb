' Holds one reported error: its line, its column, a description and an integer type code. The
' constructor sets all four, and they stay publicly writable.
Imports System.Windows.Forms

Public Class ErrorItem
    Public _line As Integer = 0
    Public _Column As Integer = 0
    Public _Description As String = ""
    Public _Type As Integer = 0

    Public Sub New(ByVal line As Integer, ByVal conlumn As Integer, ByVal Description As String, ByVal Type As Integer)
        _line = line
        _Column = conlumn
        _Description = Description
        _Type = Type
    End Sub

End Class
