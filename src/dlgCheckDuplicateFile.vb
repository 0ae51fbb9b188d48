''' <summary>
''' Asks how to handle a set that is already loaded: OK stores 0 in iSelectPolicy when RadioButton1
''' is checked, otherwise 1, while Cancel leaves iSelectPolicy unchanged.
''' </summary>
Public Class dlgCheckDuplicateFile

    ''' <summary>
    ''' 0 = replace the loaded set, 1 = keep both.
    ''' </summary>
    Friend iSelectPolicy As Integer = 0

    Private Sub OK_Button_Click(sender As Object, e As EventArgs) Handles OK_Button.Click
        iSelectPolicy = If(RadioButton1.Checked, 0, 1)
        DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(sender As Object, e As EventArgs) Handles Cancel_Button.Click
        DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

End Class
