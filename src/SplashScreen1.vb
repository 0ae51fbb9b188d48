''' <summary>
''' The splash screen shown while the main window starts; msg shows the current start step.
''' </summary>
Public Class SplashScreen1
    Inherits System.Windows.Forms.Form

    Friend WithEvents msg As System.Windows.Forms.Label

    Public Sub New()
        msg = New System.Windows.Forms.Label()
        msg.Dock = DockStyle.Bottom
        msg.Height = 24
        msg.TextAlign = ContentAlignment.MiddleLeft
        Me.Controls.Add(msg)
        Me.FormBorderStyle = FormBorderStyle.None
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.ShowInTaskbar = False
        Me.Size = New Size(420, 160)
        Me.BackColor = Color.White
        Me.Text = Application.ProductName
    End Sub
End Class
