Public Class FormSQLExplorerConfiguration

    ''' <summary>
    ''' Closes the form with OK once the file is saved; when it cannot be saved the user is told
    ''' and the form stays open. Cancel never saves.
    ''' </summary>
    Private Sub ButtonOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOK.Click
        If Not UserControlSQLExplorerSetup1.SaveXML() Then
            DevComponents.DotNetBar.MessageBoxEx.Show("The file could not be saved.", "Save Error", _
                MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return
        End If
        Me.DialogResult = DialogResult.OK
    End Sub

End Class
