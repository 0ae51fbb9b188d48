' Orders AdvTree nodes by their Text using String.Compare, and pairs an object with a type string
' and a type name in TagItem.
Imports DevComponents.AdvTree

Public Class NodeSorter
    Implements IComparer

    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare

        Try

            Dim xnode As Node = x
            Dim ynode As Node = y

            Return String.Compare(xnode.Text, ynode.Text)

        Catch ex As Exception

            ' If the arguments do not cast to Node or have no usable Text, the exception is caught
            ' and the pair counts as equal instead of stopping the sort.
            Return 0
        End Try
    End Function
End Class

Friend Class TagItem

    Public _Type As String = ""
    Public _TypeName As String = ""
    Public _Object As Object = Nothing

    Public Sub New(ByVal sType As String, ByVal sTypeName As String, ByVal oObject As Object)

        _Type = sType
        _TypeName = sTypeName
        _Object = oObject

    End Sub

End Class
