' Orders ListView items by the text of one column, ignoring case, and serves as a ListView's item
' sorter: callers set SortColumn and Order, then sort. Descending order negates each comparison,
' and when Order is left at None every pair compares equal.
#If Not VIEWING Then
Namespace Components.ConsoleControl
    Public Class ListViewColumnSorter
        Implements System.Collections.IComparer

        Private _ColumnToSort As Integer = 0
        Private _OrderOfSort As SortOrder = SortOrder.None
        Private _ObjectCompare As CaseInsensitiveComparer = New CaseInsensitiveComparer()

        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
            Dim compareResult As Integer
            Dim listviewX, listviewY As ListViewItem

            listviewX = CType(x, ListViewItem)
            listviewY = CType(y, ListViewItem)

            ' Sub-item 0 holds the item's own text, so SortColumn 0 sorts by the first column. An
            ' index beyond an item's sub-items makes SubItems throw.
            compareResult = _ObjectCompare.Compare(listviewX.SubItems(_ColumnToSort).Text, listviewY.SubItems(_ColumnToSort).Text)

            If _OrderOfSort = SortOrder.Ascending Then
                Return compareResult
            ElseIf _OrderOfSort = SortOrder.Descending Then
                Return (-compareResult)
            Else
                Return 0
            End If
        End Function

        Public Property SortColumn() As Integer
            Set(ByVal Value As Integer)
                _ColumnToSort = Value
            End Set
            Get
                Return _ColumnToSort
            End Get
        End Property

        Public Property Order() As SortOrder
            Set(ByVal Value As SortOrder)
                _OrderOfSort = Value
            End Set
            Get
                Return _OrderOfSort
            End Get
        End Property
    End Class

End Namespace
#End If
