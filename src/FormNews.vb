''' <summary>
''' Asks for the title and the address of a news feed to add to the start page.
''' </summary>
Public Class FormNews

    ''' <summary>
    ''' Both properties trim surrounding spaces, so a title made only of blanks counts as empty in
    ''' the OK check below.
    ''' </summary>
    Public ReadOnly Property Title As String
        Get
            Return TextBoxTitle.Text.Trim
        End Get
    End Property

    ''' <summary>
    ''' The feed address.
    ''' </summary>
    Public ReadOnly Property Links As String
        Get
            Return TextBoxLinks.Text.Trim
        End Get
    End Property

    Private Sub OK_Button_Click(sender As Object, e As EventArgs) Handles OK_Button.Click
        Dim u As Uri = Nothing
        If Title = "" Then
            MessageBox.Show(Me, "Enter a title for the feed.", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If
        If Not Uri.TryCreate(Links, UriKind.Absolute, u) OrElse (u.Scheme <> Uri.UriSchemeHttp AndAlso u.Scheme <> Uri.UriSchemeHttps) Then
            MessageBox.Show(Me, "Enter the feed address as http://... or https://...", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If
        ' An early Return leaves the form open for the user to correct the entry. Setting
        ' DialogResult before Close makes ShowDialog return OK.
        DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(sender As Object, e As EventArgs) Handles Cancel_Button.Click
        DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

End Class
