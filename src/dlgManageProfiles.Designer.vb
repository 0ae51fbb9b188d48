<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgManageProfiles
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
   Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgManageProfiles))
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.LinkLabel1 = New System.Windows.Forms.LinkLabel()
        Me.ButtonEdit2 = New System.Windows.Forms.Button()
        Me.ButtonEdit1 = New System.Windows.Forms.Button()
        Me.CheckProfile2 = New System.Windows.Forms.CheckBox()
        Me.CheckProfile1 = New System.Windows.Forms.CheckBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.ButtonEdit4 = New System.Windows.Forms.Button()
        Me.CheckProfile4 = New System.Windows.Forms.CheckBox()
        Me.ButtonEdit3 = New System.Windows.Forms.Button()
        Me.CheckProfile3 = New System.Windows.Forms.CheckBox()
        Me.TextBox2 = New System.Windows.Forms.TextBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.ButtonEdit5 = New System.Windows.Forms.Button()
        Me.CheckProfile5 = New System.Windows.Forms.CheckBox()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'OK_Button
        '
        resources.ApplyResources(Me.OK_Button, "OK_Button")
        Me.OK_Button.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.OK_Button.Name = "OK_Button"
        '
        'Cancel_Button
        '
        resources.ApplyResources(Me.Cancel_Button, "Cancel_Button")
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Name = "Cancel_Button"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.LinkLabel1)
        Me.GroupBox1.Controls.Add(Me.ButtonEdit2)
        Me.GroupBox1.Controls.Add(Me.ButtonEdit1)
        Me.GroupBox1.Controls.Add(Me.CheckProfile2)
        Me.GroupBox1.Controls.Add(Me.CheckProfile1)
        resources.ApplyResources(Me.GroupBox1, "GroupBox1")
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.TabStop = False
        '
        'LinkLabel1
        '
        resources.ApplyResources(Me.LinkLabel1, "LinkLabel1")
        Me.LinkLabel1.Name = "LinkLabel1"
        Me.LinkLabel1.TabStop = True
        '
        'ButtonEdit2
        '
        resources.ApplyResources(Me.ButtonEdit2, "ButtonEdit2")
        Me.ButtonEdit2.Name = "ButtonEdit2"
        Me.ButtonEdit2.UseVisualStyleBackColor = True
        '
        'ButtonEdit1
        '
        resources.ApplyResources(Me.ButtonEdit1, "ButtonEdit1")
        Me.ButtonEdit1.Name = "ButtonEdit1"
        Me.ButtonEdit1.UseVisualStyleBackColor = True
        '
        'CheckProfile2
        '
        resources.ApplyResources(Me.CheckProfile2, "CheckProfile2")
        Me.CheckProfile2.Name = "CheckProfile2"
        Me.CheckProfile2.UseVisualStyleBackColor = True
        '
        'CheckProfile1
        '
        resources.ApplyResources(Me.CheckProfile1, "CheckProfile1")
        Me.CheckProfile1.Name = "CheckProfile1"
        Me.CheckProfile1.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.ButtonEdit4)
        Me.GroupBox2.Controls.Add(Me.CheckProfile4)
        Me.GroupBox2.Controls.Add(Me.ButtonEdit3)
        Me.GroupBox2.Controls.Add(Me.CheckProfile3)
        resources.ApplyResources(Me.GroupBox2, "GroupBox2")
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.TabStop = False
        '
        'ButtonEdit4
        '
        resources.ApplyResources(Me.ButtonEdit4, "ButtonEdit4")
        Me.ButtonEdit4.Name = "ButtonEdit4"
        Me.ButtonEdit4.UseVisualStyleBackColor = True
        '
        'CheckProfile4
        '
        resources.ApplyResources(Me.CheckProfile4, "CheckProfile4")
        Me.CheckProfile4.Name = "CheckProfile4"
        Me.CheckProfile4.UseVisualStyleBackColor = True
        '
        'ButtonEdit3
        '
        resources.ApplyResources(Me.ButtonEdit3, "ButtonEdit3")
        Me.ButtonEdit3.Name = "ButtonEdit3"
        Me.ButtonEdit3.UseVisualStyleBackColor = True
        '
        'CheckProfile3
        '
        resources.ApplyResources(Me.CheckProfile3, "CheckProfile3")
        Me.CheckProfile3.Name = "CheckProfile3"
        Me.CheckProfile3.UseVisualStyleBackColor = True
        '
        'TextBox2
        '
        Me.TextBox2.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TextBox2.ForeColor = System.Drawing.Color.Red
        resources.ApplyResources(Me.TextBox2, "TextBox2")
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.ReadOnly = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.ButtonEdit5)
        Me.GroupBox3.Controls.Add(Me.CheckProfile5)
        resources.ApplyResources(Me.GroupBox3, "GroupBox3")
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.TabStop = False
        '
        'ButtonEdit5
        '
        resources.ApplyResources(Me.ButtonEdit5, "ButtonEdit5")
        Me.ButtonEdit5.Name = "ButtonEdit5"
        Me.ButtonEdit5.UseVisualStyleBackColor = True
        '
        'CheckProfile5
        '
        resources.ApplyResources(Me.CheckProfile5, "CheckProfile5")
        Me.CheckProfile5.Name = "CheckProfile5"
        Me.CheckProfile5.UseVisualStyleBackColor = True
        '
        'dlgManageProfiles
        '
        Me.AcceptButton = Me.OK_Button
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me.Cancel_Button
        Me.Controls.Add(Me.Cancel_Button)
        Me.Controls.Add(Me.OK_Button)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.TextBox2)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgManageProfiles"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.TopMost = True
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents CheckProfile2 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckProfile1 As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents CheckProfile4 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckProfile3 As System.Windows.Forms.CheckBox
    Friend WithEvents ButtonEdit1 As System.Windows.Forms.Button
    Friend WithEvents ButtonEdit2 As System.Windows.Forms.Button
    Friend WithEvents ButtonEdit4 As System.Windows.Forms.Button
    Friend WithEvents ButtonEdit3 As System.Windows.Forms.Button
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents LinkLabel1 As System.Windows.Forms.LinkLabel
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents ButtonEdit5 As System.Windows.Forms.Button
    Friend WithEvents CheckProfile5 As System.Windows.Forms.CheckBox
End Class
