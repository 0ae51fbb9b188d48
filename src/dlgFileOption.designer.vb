<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgFileOption
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing Then
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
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
        Me.LabelX1 = New DevComponents.DotNetBar.LabelX
        Me.LabelX2 = New DevComponents.DotNetBar.LabelX
        Me.ButtonX1 = New DevComponents.DotNetBar.ButtonX
        Me.UserControlFileButtonKeepboth = New PSP.UserControlFileButton
        Me.UserControlFileButtonDontCopy = New PSP.UserControlFileButton
        Me.UserControlFileButtonCopyReplace = New PSP.UserControlFileButton
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'LabelX1
        '
        Me.LabelX1.AutoSize = True
        Me.LabelX1.BackgroundStyle.Class = My.Resources.Messages.licInfo2
        Me.LabelX1.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LabelX1.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelX1.Location = New System.Drawing.Point(12, 12)
        Me.LabelX1.Name = "LabelX1"
        Me.LabelX1.Size = New System.Drawing.Size(386, 19)
        Me.LabelX1.TabIndex = 4
        Me.LabelX1.Text = "There is already a file with the same name in this location."
        '
        'LabelX2
        '
        Me.LabelX2.AutoSize = True
        Me.LabelX2.BackgroundStyle.Class = My.Resources.Messages.licInfo2
        Me.LabelX2.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LabelX2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelX2.ForeColor = System.Drawing.Color.Black
        Me.LabelX2.Location = New System.Drawing.Point(12, 37)
        Me.LabelX2.Name = "LabelX2"
        Me.LabelX2.Size = New System.Drawing.Size(194, 15)
        Me.LabelX2.TabIndex = 7
        Me.LabelX2.Text = "Select the action you would like to take:"
        '
        'ButtonX1
        '
        Me.ButtonX1.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonX1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonX1.ColorTable = DevComponents.DotNetBar.eButtonColor.Magenta
        Me.ButtonX1.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonX1.Location = New System.Drawing.Point(329, 15)
        Me.ButtonX1.Name = "ButtonX1"
        Me.ButtonX1.Size = New System.Drawing.Size(67, 23)
        Me.ButtonX1.TabIndex = 11
        Me.ButtonX1.Text = "Cancel"
        '
        'UserControlFileButtonKeepboth
        '
        Me.UserControlFileButtonKeepboth.BackColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.UserControlFileButtonKeepboth.Location = New System.Drawing.Point(12, 271)
        Me.UserControlFileButtonKeepboth.Margin = New System.Windows.Forms.Padding(4)
        Me.UserControlFileButtonKeepboth.Name = "UserControlFileButtonKeepboth"
        Me.UserControlFileButtonKeepboth.Size = New System.Drawing.Size(382, 88)
        Me.UserControlFileButtonKeepboth.TabIndex = 10
        '
        'UserControlFileButtonDontCopy
        '
        Me.UserControlFileButtonDontCopy.BackColor = System.Drawing.SystemColors.Control
        Me.UserControlFileButtonDontCopy.Location = New System.Drawing.Point(12, 166)
        Me.UserControlFileButtonDontCopy.Margin = New System.Windows.Forms.Padding(4)
        Me.UserControlFileButtonDontCopy.Name = "UserControlFileButtonDontCopy"
        Me.UserControlFileButtonDontCopy.Size = New System.Drawing.Size(382, 88)
        Me.UserControlFileButtonDontCopy.TabIndex = 9
        '
        'UserControlFileButtonCopyReplace
        '
        Me.UserControlFileButtonCopyReplace.BackColor = System.Drawing.SystemColors.Control
        Me.UserControlFileButtonCopyReplace.Location = New System.Drawing.Point(12, 63)
        Me.UserControlFileButtonCopyReplace.Margin = New System.Windows.Forms.Padding(4)
        Me.UserControlFileButtonCopyReplace.Name = "UserControlFileButtonCopyReplace"
        Me.UserControlFileButtonCopyReplace.Size = New System.Drawing.Size(382, 88)
        Me.UserControlFileButtonCopyReplace.TabIndex = 8
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.ButtonX1)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 372)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(406, 48)
        Me.Panel1.TabIndex = 12
        '
        'dlgFileOption
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.Color.White
        Me.CancelButton = Me.ButtonX1
        Me.ClientSize = New System.Drawing.Size(406, 420)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.UserControlFileButtonKeepboth)
        Me.Controls.Add(Me.UserControlFileButtonDontCopy)
        Me.Controls.Add(Me.UserControlFileButtonCopyReplace)
        Me.Controls.Add(Me.LabelX2)
        Me.Controls.Add(Me.LabelX1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgFileOption"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Copy Script"
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents LabelX1 As DevComponents.DotNetBar.LabelX
    Friend WithEvents LabelX2 As DevComponents.DotNetBar.LabelX
    Friend WithEvents UserControlFileButtonCopyReplace As PSP.UserControlFileButton
    Friend WithEvents UserControlFileButtonDontCopy As PSP.UserControlFileButton
    Friend WithEvents UserControlFileButtonKeepboth As PSP.UserControlFileButton
    Friend WithEvents ButtonX1 As DevComponents.DotNetBar.ButtonX
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
#End Region

End Class
