Public Class FormSQLExplorerConfiguration

    ''' <summary>
    ''' Runs before ButtonOK's DialogResult closes the form; Cancel never saves.
    ''' </summary>
    Private Sub ButtonOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOK.Click
        UserControlSQLExplorerSetup1.SaveXML()
    End Sub

End Class
