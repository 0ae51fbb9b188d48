' Lists system parameters in a grid and returns the user's entries as one delimited string.
' setupProperty adds one row per item with four columns: name, type, default and values. The first
' three are grey and read-only. The values column is locked when the item already has a property
' value, and editable otherwise. The OK handler keeps the dialog open while any row has both
' default and value blank. Parameter then joins every row, so setupProperty must fill the grid
' before it is read.
Imports DevComponents.DotNetBar

Public Class FormSystemExplorerUserInput
    Inherits Office2007Form
    Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
    End Sub

    Friend Sub setupProperty(ByVal pic As SystemParameterItemCollection)
        ' The Try wraps the whole loop, so an exception on one item leaves earlier rows filled and
        ' skips the rest silently.
        Try
            Dim row As Integer

            For Each spi As SystemParameterItem In pic
                ' Rows.Add returns the new row's index, which addresses that row's cells below.
                row = DataGridViewXParameter.Rows.Add()  ' need to add a row first
                '1. name
                Dim textb As Windows.Forms.DataGridViewTextBoxCell = TryCast(DataGridViewXParameter.Rows(row).Cells(0), Windows.Forms.DataGridViewTextBoxCell)
                textb.ReadOnly = True
                DataGridViewXParameter.Rows(row).Cells(0).Style.ForeColor = Color.Gray
                DataGridViewXParameter.Rows(row).Cells(0).Value() = spi.sParameter

                '2. column type
                textb = TryCast(DataGridViewXParameter.Rows(row).Cells(1), Windows.Forms.DataGridViewTextBoxCell)
                textb.ReadOnly = True
                DataGridViewXParameter.Rows(row).Cells(1).Style.ForeColor = Color.Gray
                DataGridViewXParameter.Rows(row).Cells(1).Value() = spi.sType

                '3. default value
                textb = TryCast(DataGridViewXParameter.Rows(row).Cells(2), Windows.Forms.DataGridViewTextBoxCell)
                textb.ReadOnly = True
                DataGridViewXParameter.Rows(row).Cells(2).Style.ForeColor = Color.Gray
                DataGridViewXParameter.Rows(row).Cells(2).Value() = spi.sDefault

                '4. values
                Dim vals() As String = {","}
                ' Example: an item with sProperty "a" shows "a" grey and locked, while an empty
                ' sProperty gives a black, editable empty cell for the user to fill.
                If spi.sProperty <> "" Then
                    'values are available
                    textb = TryCast(DataGridViewXParameter.Rows(row).Cells(3), Windows.Forms.DataGridViewTextBoxCell)
                    textb.ReadOnly = True
                    DataGridViewXParameter.Rows(row).Cells(3).Style.ForeColor = Color.Gray
                    DataGridViewXParameter.Rows(row).Cells(3).Value() = spi.sProperty
                Else
                    textb = TryCast(DataGridViewXParameter.Rows(row).Cells(3), Windows.Forms.DataGridViewTextBoxCell)
                    textb.ReadOnly = False
                    DataGridViewXParameter.Rows(row).Cells(3).Style.ForeColor = Color.Black
                    DataGridViewXParameter.Rows(row).Cells(3).Value() = ""
                End If
            Next
        Catch ex As Exception
        Finally
        End Try
    End Sub

    Friend ReadOnly Property Parameter As String
        Get
            ' Resetting on each read stops repeated reads from appending to the previous result.
            _parameter = ""
            For row As Integer = 0 To DataGridViewXParameter.Rows.Count - 1
                Try
                    Dim dgvrow As Windows.Forms.DataGridViewRow = DataGridViewXParameter.Rows(row)
                    Dim tmp As String = ""
                    If dgvrow.Cells(3).Value Is Nothing Then
                        tmp = ""
                    Else
                        tmp = dgvrow.Cells(3).Value.ToString
                    End If
                    ' Fields are separated by "|X|" and each row ends with "|Z|", so name "p",
                    ' type "int", default "1" and an empty value give "p|X|int|X|1||Z|". A row
                    ' with Nothing in cells 0 to 2 throws and is left out by the empty Catch.
                    _parameter = _parameter & dgvrow.Cells(0).Value.ToString & "|X|" & dgvrow.Cells(1).Value.ToString & "|X|" & dgvrow.Cells(2).Value.ToString & "|X|" & tmp & "|Z|"
                Catch ex As Exception
                Finally
                End Try
            Next
            Return _parameter

        End Get

    End Property
    Dim _parameter As String
    Private Sub ButtonOK_Click(sender As System.Object, e As System.EventArgs) Handles ButtonOK.Click

        For row As Integer = 0 To DataGridViewXParameter.Rows.Count - 1
            Try
                Dim dgvrow As Windows.Forms.DataGridViewRow = DataGridViewXParameter.Rows(row)
                ' A row passes if either default or value has text. A Nothing cell throws on
                ' ToString, and the empty Catch then skips that row's check.
                If dgvrow.Cells(2).Value.ToString.Trim = "" And dgvrow.Cells(3).Value.ToString.Trim = "" Then
                    MessageBoxEx.Show("Parameter without a default value can't be blank.", "Error", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Error)
                    ' The result stays None, which keeps the dialog open so the user can fill in
                    ' the value.
                    DialogResult = System.Windows.Forms.DialogResult.None
                    Exit Sub
                End If
            Catch ex As Exception
            Finally
            End Try
        Next
        ' Reached only when no row failed the check; setting OK closes the modal dialog.
        DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub
End Class
