Public Class ListViewColumnSorterTests
    ' The module, snap-in and computer lists sort by the clicked column through this comparer.
    <Fact>
    Public Sub SortsByTheChosenColumnInBothDirections()
        Dim sorter As New PSP.Components.ConsoleControl.ListViewColumnSorter()
        Dim a As New ListViewItem(New String() {"zeta", "Alpha"})
        Dim b As New ListViewItem(New String() {"alpha", "beta"})
        sorter.SortColumn = 1
        sorter.Order = SortOrder.Ascending
        Assert.True(sorter.Compare(a, b) < 0)
        sorter.Order = SortOrder.Descending
        Assert.True(sorter.Compare(a, b) > 0)
        sorter.Order = SortOrder.None
        Assert.Equal(0, sorter.Compare(a, b))
    End Sub
End Class
