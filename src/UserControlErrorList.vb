' Shows either an error list or a label, as chosen by ErrorOn. Double-clicks on the list are
' forwarded to hosts through the control's own ErrorDoubleClick event, with the list's sender and
' mouse arguments passed unchanged.
Imports System.Windows.Forms


Public Partial Class UserControlErrorList

    Public Sub New()

        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Public Event ErrorDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)

    Private Sub errorsListViewEX_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles errorsListViewEX.MouseDoubleClick

        RaiseEvent ErrorDoubleClick(sender, e)

    End Sub

    Private _erroron As Boolean

    Public Property ErrorOn() As Boolean
        Set(ByVal value As Boolean)
            _erroron = value
            ' True shows the list and hides the label, and False does the reverse, so exactly one
            ' of the two is visible after each assignment.
            If _erroron Then
                errorsListViewEX.Visible = True
                LabelXError.Visible = False
            Else
                errorsListViewEX.Visible = False
                LabelXError.Visible = True
            End If
        End Set
        Get
            Return _erroron
        End Get
    End Property

End Class
