''' <summary>
''' Stores one parameter's name, type, default value and property as plain strings, and
''' ParameterItemCollection keeps them in a typed list. Remove shows a message box instead of
''' throwing when the index is out of range, and the indexer casts each stored entry back to
''' ParameterItem.
''' </summary>
Friend Class ParameterItem

    Public sParameter As String = ""
    Public sType As String = ""
    Public sDefault As String = ""
    Public sProperty As String = ""

End Class

Friend Class ParameterItemCollection
    Inherits System.Collections.CollectionBase

    Public Sub Add(ByVal pi As ParameterItem)
        List.Add(pi)
    End Sub

    Public Sub Remove(ByVal index As Integer)
        If (index > Count - 1) Or (index < 0) Then
            System.Windows.Forms.MessageBox.Show("Index not valid!")
        Else
            List.RemoveAt(index)
        End If
    End Sub

    Default Public ReadOnly Property Item(ByVal index As Integer) As ParameterItem
        Get
            Return CType(List.Item(index), ParameterItem)
        End Get
    End Property

End Class
