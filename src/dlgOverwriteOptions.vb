''' <summary>
''' Dialog that closes when OK or Cancel is clicked, setting DialogResult to OK or Cancel so the
''' code that showed it can tell which was chosen.
''' </summary>
Public Class dlgOverwriteOptions

    Private Sub OK_Button_Click(sender As Object, e As EventArgs) Handles OK_Button.Click
        DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(sender As Object, e As EventArgs) Handles Cancel_Button.Click
        DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

End Class
