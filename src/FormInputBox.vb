''' <summary>
''' Asks for one line of text, such as the arguments for a script run. The caller reads
''' TextBoxInput.Text after ShowDialog returns OK.
''' </summary>
Public Class FormInputBox

    Public Sub New(ByVal prompt As String, ByVal title As String, ByVal defaultText As String)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.Text = title
        LabelXPrompt.Text = prompt
        TextBoxInput.Text = defaultText
    End Sub

    Private Sub FormInputBox_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        TextBoxInput.SelectAll()
        TextBoxInput.Focus()
    End Sub
End Class
