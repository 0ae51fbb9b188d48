' Builds a fixed-size 300x70 dialog with no control box, caption or taskbar entry, showing a
' centered message that a reflection cache is being built.
Imports System.Windows.Forms

Friend Class CacheSplash
    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.ControlBox = False
        Me.FormBorderStyle = Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False

        Me.Size = New System.Drawing.Size(300, 70)
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.Text = Nothing

        Dim rc As Rectangle = Me.ClientRectangle
        ' Shrinks the client rectangle by 5 pixels on every side, so the label fills the client
        ' area minus 10 in each dimension, leaving a margin.
        rc.Inflate(-5, -5)
        Dim lab As New Label
        lab.Bounds = rc
        lab.Parent = Me
        lab.Text = "Building .NET assembly reflection cache..." & vbCrLf & _
         "If this is the first time loading this form then it " & _
            "may take several seconds but will be much faster " & _
            "the next time this form loads."
    End Sub

End Class
