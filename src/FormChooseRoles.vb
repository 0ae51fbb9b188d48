''' <summary>
''' A role picker: each of three buttons stores a fixed role name and sets the result to OK, and the
''' caller reads roles and DoNotAskAgain afterwards.
''' </summary>
Public Class FormChooseRoles
    ''' <summary>
    ''' Stays empty unless a role button was clicked, so roles returns an empty string if the dialog
    ''' closes any other way.
    ''' </summary>
    Private _role As String = String.Empty
    Sub New()
        InitializeComponent()
    End Sub
    Public ReadOnly Property roles() As String
        Get
            Return _role
        End Get
    End Property
    Public Property DoNotAskAgain() As Boolean
        Get
            Return Me.CheckBoxXDnAsk.Checked
        End Get
        Set(ByVal value As Boolean)
            Me.CheckBoxXDnAsk.Checked = value
        End Set
    End Property
    Private Sub ButtonItemSQL_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonItemSQL.Click
        _role = "SQL"
        ' When the form is shown with ShowDialog, setting DialogResult closes it and returns OK.
        Me.DialogResult = Windows.Forms.DialogResult.OK

    End Sub

    Private Sub ButtonItemSharePoint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonItemSharePoint.Click
        _role = "SharePoint"
        Me.DialogResult = Windows.Forms.DialogResult.OK

    End Sub

    Private Sub ButtonItemOther_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonItemOther.Click
        _role = "Other"
        Me.DialogResult = Windows.Forms.DialogResult.OK

    End Sub
End Class
