''' <summary>
''' Imports the XML script structure into the Script Tree
''' </summary>
''' <remarks></remarks>
Public Class dlgImportXMLTree

    Private Sub OK_Button_Click(sender As Object, e As EventArgs) Handles OK_Button.Click
        ' Yes means merge into the selected set and Retry means add a new set; callers test these,
        ' never OK.
        If optMerge.Checked Then
            DialogResult = System.Windows.Forms.DialogResult.Yes
        Else
            DialogResult = System.Windows.Forms.DialogResult.Retry
        End If
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(sender As Object, e As EventArgs) Handles Cancel_Button.Click
        DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
End Class
