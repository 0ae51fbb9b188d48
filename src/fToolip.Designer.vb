<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fToolip
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.MarkupLabel1 = New ActiproSoftware.MarkupLabel.MarkupLabel
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.SuspendLayout()
        '
        'MarkupLabel1
        '
        Me.MarkupLabel1.BackColor = System.Drawing.SystemColors.Info
        Me.MarkupLabel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MarkupLabel1.ForeColor = System.Drawing.SystemColors.InfoText
        Me.MarkupLabel1.Location = New System.Drawing.Point(0, 0)
        Me.MarkupLabel1.MaxWidth = 20
        Me.MarkupLabel1.Name = "MarkupLabel1"
        Me.MarkupLabel1.Size = New System.Drawing.Size(163, 42)
        Me.MarkupLabel1.TabIndex = 4
        Me.MarkupLabel1.Text = "<a href=""test"">TESTING</a>"
        '
        'fToolip
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(163, 42)
        Me.ControlBox = False
        Me.Controls.Add(Me.MarkupLabel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MinimumSize = New System.Drawing.Size(2, 2)
        Me.Name = "fToolip"
        Me.ShowInTaskbar = False
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents MarkupLabel1 As ActiproSoftware.MarkupLabel.MarkupLabel
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
End Class
