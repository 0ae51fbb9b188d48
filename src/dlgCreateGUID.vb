' Shows a new random GUID when the dialog opens and on each create click, copies the shown value
' to the clipboard, and closes on exit.
Option Explicit On
Option Strict On
Public Class dlgCreateGUID

    Private Sub ButtonXCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonXCopy.Click
        Clipboard.SetText(LabelXGuid.Text)
    End Sub
    Private Sub ButtonXCreateGUID_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonXCreateGUID.Click
        LabelXGuid.Text = CreateGUID()
    End Sub
    Private Function CreateGUID() As String
        Dim strGuid As String
        Dim gidNew As Guid = Guid.NewGuid()
        ' ToString with no format gives 32 hex digits in hyphenated groups.
        strGuid = gidNew.ToString
        Return strGuid
    End Function
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Must follow InitializeComponent, which creates the label.
        LabelXGuid.Text = CreateGUID()
        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Private Sub ButtonXExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonXExit.Click
        Me.Close()
    End Sub
End Class
