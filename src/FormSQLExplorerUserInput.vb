' Shows SQL parameters in a four-column grid and lets the user enter values only for parameters
' that have no preset property. setupProperty fills the grid before the dialog is used.
' ButtonOK_Click keeps the dialog open while any row has both a blank default and a blank value.
' The caller then reads Parameter to get every row joined into one delimited string.
Imports DevComponents.DotNetBar

Public Class FormSQLExplorerUserInput
    Private _parameter As String

    ''' <summary>
    ''' Each item adds one row. Columns 0 to 2 are read-only and gray. Column 3 is locked with the
    ''' item's property when that is non-empty; otherwise it is editable, black and blank. Any
    ''' exception quietly ends the loop, keeping the rows added so far.
    ''' </summary>
    Friend Sub setupProperty(ByVal pic As SQLParameterItemCollection)
        Dim i As Integer
        Dim spi As SQLParameterItem
        Try
            For Each spi In pic
                i = DataGridViewXParameter.Rows.Add
                CType(DataGridViewXParameter.Rows(i).Cells(0), DataGridViewTextBoxCell).ReadOnly = True
                DataGridViewXParameter.Rows(i).Cells(0).Style.ForeColor = Color.Gray
                DataGridViewXParameter.Rows(i).Cells(0).Value = spi.sParameter

                CType(DataGridViewXParameter.Rows(i).Cells(1), DataGridViewTextBoxCell).ReadOnly = True
                DataGridViewXParameter.Rows(i).Cells(1).Style.ForeColor = Color.Gray
                DataGridViewXParameter.Rows(i).Cells(1).Value = spi.sType

                CType(DataGridViewXParameter.Rows(i).Cells(2), DataGridViewTextBoxCell).ReadOnly = True
                DataGridViewXParameter.Rows(i).Cells(2).Style.ForeColor = Color.Gray
                DataGridViewXParameter.Rows(i).Cells(2).Value = spi.sDefault


                Dim splitter As String() = New String(0) {}
                splitter(0) = ","

                If spi.sProperty <> "" Then
                    CType(DataGridViewXParameter.Rows(i).Cells(3), DataGridViewTextBoxCell).ReadOnly = True
                    DataGridViewXParameter.Rows(i).Cells(3).Style.ForeColor = Color.Gray
                    DataGridViewXParameter.Rows(i).Cells(3).Value = spi.sProperty
                Else
                    CType(DataGridViewXParameter.Rows(i).Cells(3), DataGridViewTextBoxCell).ReadOnly = False
                    DataGridViewXParameter.Rows(i).Cells(3).Style.ForeColor = Color.Black
                    DataGridViewXParameter.Rows(i).Cells(3).Value = ""
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub

    Friend ReadOnly Property Parameter() As String
        Get
            ' The string is rebuilt from the grid on each read. For example, a row holding a, int,
            ' 0, 5 yields "a|X|int|X|0|X|5|Z|".
            _parameter = ""
            For i As Integer = 0 To DataGridViewXParameter.Rows.Count - 1
                Try
                    Dim r As DataGridViewRow = DataGridViewXParameter.Rows(i)
                    Dim myValue As String = ""
                    ' An unset value cell becomes an empty string, so the row is still emitted.
                    If r.Cells(3).Value Is Nothing Then
                        myValue = ""
                    Else
                        myValue = r.Cells(3).Value.ToString
                    End If
                    ' If cells 0 to 2 hold Nothing, ToString throws, and the Catch drops that row
                    ' from the result.
                    _parameter = _parameter & r.Cells(0).Value.ToString & "|X|" & r.Cells(1).Value.ToString & "|X|" & r.Cells(2).Value.ToString & "|X|" & myValue & "|Z|"
                Catch ex As Exception
                End Try
            Next
            Return _parameter
        End Get
    End Property

    Private Sub ButtonOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOK.Click
        For i As Integer = 0 To DataGridViewXParameter.Rows.Count - 1
            Try
                Dim r As DataGridViewRow = DataGridViewXParameter.Rows(i)
                ' And evaluates both sides, so Nothing in either cell throws and the Catch skips
                ' that row's check. A default of "" with a value of " " trims to blank and fails.
                If r.Cells(2).Value.ToString.Trim = "" And r.Cells(3).Value.ToString.Trim = "" Then
                    MessageBoxEx.Show("Parameter without a default value can't be blank.", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    ' The result stays None, so the dialog stays open for the user to correct the
                    ' row.
                    Me.DialogResult = Windows.Forms.DialogResult.None
                    Exit Sub
                End If
            Catch ex As Exception
            End Try
        Next
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub
End Class
