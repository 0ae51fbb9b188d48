''' <summary>
''' A tile made of a panel, picture and three labels that acts as one button: hovering over any part
''' shifts the panel's second background gradient color, and clicking any part raises onUserSelect.
''' </summary>
Public Class UserControlFileButton
    Public Event onUserSelect()

    Private Sub mainMouseEnter(ByVal sender As Object, ByVal e As EventArgs) Handles GroupPanel1.MouseEnter, PictureBoxImage.MouseEnter, LabelXTitle.MouseEnter, LabelXDetail.MouseEnter, LabelXDescription.MouseEnter
        GroupPanel1.Style.BackColor2SchemePart = DevComponents.DotNetBar.eColorSchemePart.ItemPressedBackground2
    End Sub

    Private Sub mainMouseMouseLeave(ByVal sender As Object, ByVal e As EventArgs) Handles GroupPanel1.MouseLeave, PictureBoxImage.MouseLeave, LabelXTitle.MouseLeave, LabelXDetail.MouseLeave, LabelXDescription.MouseLeave
        ' Restores the scheme part that mainMouseEnter replaced.
        GroupPanel1.Style.BackColor2SchemePart = DevComponents.DotNetBar.eColorSchemePart.ItemPressedBackground
    End Sub
    ''' <summary>
    ''' All five controls' clicks funnel here, and the event carries no arguments, so subscribers
    ''' cannot tell which part was clicked.
    ''' </summary>
    Private Sub LabelXDetail_Click(ByVal sender As Object, ByVal e As EventArgs) Handles GroupPanel1.Click, PictureBoxImage.Click, LabelXTitle.Click, LabelXDetail.Click, LabelXDescription.Click
        RaiseEvent onUserSelect()
    End Sub
End Class
