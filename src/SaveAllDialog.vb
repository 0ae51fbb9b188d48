''' <summary>
''' Lists the modified documents before they are closed. Yes saves them all, No closes them
''' without saving and Cancel keeps them open.
''' </summary>
Public Class SaveAllDialog

    ''' <summary>
    ''' Adds a document by name and tab image; its text is shown when the entry is selected.
    ''' </summary>
    Public Sub Add(ByVal fileName As String, ByVal image As Image, ByVal text As String)
        Dim key As String = ImageList1.Images.Count.ToString
        If image IsNot Nothing Then ImageList1.Images.Add(key, image)
        Dim item As New ListViewItem(fileName)
        If image IsNot Nothing Then item.ImageKey = key
        item.Tag = text
        ListView1.Items.Add(item)
        If ListView1.Items.Count = 1 Then item.Selected = True
    End Sub

    Private Sub ListView1_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ListView1.SelectedIndexChanged
        If ListView1.SelectedItems.Count > 0 Then
            TextBoxPreview.Text = CStr(ListView1.SelectedItems(0).Tag)
        Else
            TextBoxPreview.Text = ""
        End If
    End Sub

    Private Sub Yes_Button_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Yes_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Yes
        Me.Close()
    End Sub

    Private Sub No_Button_Click(ByVal sender As Object, ByVal e As EventArgs) Handles No_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.No
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

End Class
