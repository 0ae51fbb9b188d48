Public Class dlgManageModules


    ''' <summary>
    ''' When True, modules loaded by a profile keep their check state.
    ''' </summary>
    Public bSetup As Boolean = False

    Private lvwColumnSorter As ListViewColumnSorter

    Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Create an instance of a ListView column sorter and assign it
        ' to the ListView control.
        lvwColumnSorter = New ListViewColumnSorter()
        Me.ListView1.ListViewItemSorter = lvwColumnSorter

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.DialogResult = DialogResult.OK
        ' Hide rather than Close, so the caller can still read the checked items after the dialog
        ' returns.
        Me.Hide()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Hide()
    End Sub

    Private Sub ListView1_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles ListView1.ColumnClick
        ' Determine whether the column is the same as the last column clicked.
        If e.Column = lvwColumnSorter.SortColumn Then
            ' Reverse the current sort direction for this column.
            If (lvwColumnSorter.Order = System.Windows.Forms.SortOrder.Ascending) Then
                lvwColumnSorter.Order = System.Windows.Forms.SortOrder.Descending
            Else
                lvwColumnSorter.Order = System.Windows.Forms.SortOrder.Ascending
            End If
        Else
            ' Set the column number that is to be sorted; default to ascending.
            lvwColumnSorter.SortColumn = e.Column
            lvwColumnSorter.Order = System.Windows.Forms.SortOrder.Ascending
        End If

        ' Perform the sort with these new sort options.
        Me.ListView1.Sort()
    End Sub

    Private Sub ListView1_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles ListView1.ItemCheck
        'Don't allow the user to uncheck modules loaded by a profile during setup.
        If bSetup Then
            ' This key must match the "Profile" name given in ImageList1.
            If Me.ListView1.Items(e.Index).ImageKey = "Profile" Then
                ' Setting NewValue back to CurrentValue cancels the pending change, so a profile
                ' item keeps whatever check state it had.
                e.NewValue = e.CurrentValue
            End If
        End If
    End Sub

    ''' <summary>
    ''' This gets F1 from whichever control has focus because KeyPreview is set on the form.
    ''' </summary>
    Private Sub dlgManageModules_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.F1 Then
            GlobalVars._mainapp.ShowHelpWindow()
            GlobalVars._mainapp.helpform.WebHelp1.Navigate("", "PSP/PowerShellPlus Professional Edition/Managing PowerShellPlus/Manage User Settings/Modules.htm")
        End If
    End Sub
End Class
