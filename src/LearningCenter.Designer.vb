<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LearningCenter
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
        Me.WebHelp1 = New WebHelp
        Me.SuspendLayout()
        '
        'WebHelp1
        '
        Me.WebHelp1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WebHelp1.Location = New System.Drawing.Point(0, 0)
        Me.WebHelp1.Name = "WebHelp1"
        Me.WebHelp1.Size = New System.Drawing.Size(900, 650)
        Me.WebHelp1.TabIndex = 0
        '
        'LearningCenter
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(900, 650)
        Me.Controls.Add(Me.WebHelp1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.Name = "LearningCenter"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Learning Center"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents WebHelp1 As WebHelp

End Class
