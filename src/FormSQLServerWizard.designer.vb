<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormSQLServerWizard
    Inherits DevComponents.DotNetBar.Office2007Form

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormSQLServerWizard))
        Me.TextBoxServer = New System.Windows.Forms.TextBox()
        Me.PictureBoxSelectImage = New System.Windows.Forms.PictureBox()
        Me.TextBoxKey = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.ButtonSQLServer = New DevComponents.DotNetBar.ButtonX()
        Me.TextboxPassword = New System.Windows.Forms.TextBox()
        Me.TextboxUserName = New System.Windows.Forms.TextBox()
        Me.PasswordLabel = New System.Windows.Forms.Label()
        Me.UsernameLabel = New System.Windows.Forms.Label()
        Me.DropDownListAuthentication = New System.Windows.Forms.ComboBox()
        Me.authenticationLabel = New System.Windows.Forms.Label()
        Me.dividerLabel = New System.Windows.Forms.Label()
        Me.TextBoxDescription = New System.Windows.Forms.TextBox()
        Me.TextBoxServerName = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.LabelX8 = New DevComponents.DotNetBar.LabelX()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.ButtonCancel = New DevComponents.DotNetBar.ButtonX()
        Me.ButtonOK = New DevComponents.DotNetBar.ButtonX()
        CType(Me.PictureBoxSelectImage, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'TextBoxServer
        '
        Me.TextBoxServer.Location = New System.Drawing.Point(146, 29)
        Me.TextBoxServer.Name = "TextBoxServer"
        Me.TextBoxServer.Size = New System.Drawing.Size(173, 20)
        Me.TextBoxServer.TabIndex = 1
        '
        'PictureBoxSelectImage
        '
        Me.PictureBoxSelectImage.Image = My.Resources.Resources.server_disconnect
        Me.PictureBoxSelectImage.Location = New System.Drawing.Point(325, 134)
        Me.PictureBoxSelectImage.Name = "PictureBoxSelectImage"
        Me.PictureBoxSelectImage.Size = New System.Drawing.Size(16, 16)
        Me.PictureBoxSelectImage.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.PictureBoxSelectImage.TabIndex = 63
        Me.PictureBoxSelectImage.TabStop = False
        Me.PictureBoxSelectImage.Visible = False
        '
        'TextBoxKey
        '
        Me.TextBoxKey.Location = New System.Drawing.Point(241, 250)
        Me.TextBoxKey.Name = "TextBoxKey"
        Me.TextBoxKey.ReadOnly = True
        Me.TextBoxKey.Size = New System.Drawing.Size(102, 20)
        Me.TextBoxKey.TabIndex = 62
        Me.TextBoxKey.TabStop = False
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(238, 234)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(31, 13)
        Me.Label3.TabIndex = 61
        Me.Label3.Text = "Key :"
        '
        'ButtonSQLServer
        '
        Me.ButtonSQLServer.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonSQLServer.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueOrb
        Me.ButtonSQLServer.Location = New System.Drawing.Point(325, 29)
        Me.ButtonSQLServer.Name = "ButtonSQLServer"
        Me.ButtonSQLServer.Size = New System.Drawing.Size(18, 20)
        Me.ButtonSQLServer.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.ButtonSQLServer.TabIndex = 2
        Me.ButtonSQLServer.Text = "..."
        '
        'TextboxPassword
        '
        Me.TextboxPassword.Location = New System.Drawing.Point(146, 110)
        Me.TextboxPassword.Name = "TextboxPassword"
        Me.TextboxPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.TextboxPassword.Size = New System.Drawing.Size(197, 20)
        Me.TextboxPassword.TabIndex = 5
        '
        'TextboxUserName
        '
        Me.TextboxUserName.Location = New System.Drawing.Point(146, 84)
        Me.TextboxUserName.Name = "TextboxUserName"
        Me.TextboxUserName.Size = New System.Drawing.Size(197, 20)
        Me.TextboxUserName.TabIndex = 4
        '
        'PasswordLabel
        '
        Me.PasswordLabel.AutoSize = True
        Me.PasswordLabel.Location = New System.Drawing.Point(12, 113)
        Me.PasswordLabel.Name = "PasswordLabel"
        Me.PasswordLabel.Size = New System.Drawing.Size(56, 13)
        Me.PasswordLabel.TabIndex = 57
        Me.PasswordLabel.Text = "Password:"
        '
        'UsernameLabel
        '
        Me.UsernameLabel.AutoSize = True
        Me.UsernameLabel.Location = New System.Drawing.Point(12, 87)
        Me.UsernameLabel.Name = "UsernameLabel"
        Me.UsernameLabel.Size = New System.Drawing.Size(58, 13)
        Me.UsernameLabel.TabIndex = 56
        Me.UsernameLabel.Text = "Username:"
        '
        'DropDownListAuthentication
        '
        Me.DropDownListAuthentication.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.DropDownListAuthentication.FormattingEnabled = True
        Me.DropDownListAuthentication.Items.AddRange(New Object() {"Window Authentication", "SQL  Authentication"})
        Me.DropDownListAuthentication.Location = New System.Drawing.Point(146, 56)
        Me.DropDownListAuthentication.Name = "DropDownListAuthentication"
        Me.DropDownListAuthentication.Size = New System.Drawing.Size(197, 21)
        Me.DropDownListAuthentication.TabIndex = 3
        '
        'authenticationLabel
        '
        Me.authenticationLabel.AutoSize = True
        Me.authenticationLabel.Location = New System.Drawing.Point(0, 59)
        Me.authenticationLabel.Name = "authenticationLabel"
        Me.authenticationLabel.Size = New System.Drawing.Size(78, 13)
        Me.authenticationLabel.TabIndex = 54
        Me.authenticationLabel.Text = "Authentication:"
        '
        'dividerLabel
        '
        Me.dividerLabel.AutoSize = True
        Me.dividerLabel.Location = New System.Drawing.Point(0, 32)
        Me.dividerLabel.Name = "dividerLabel"
        Me.dividerLabel.Size = New System.Drawing.Size(87, 13)
        Me.dividerLabel.TabIndex = 52
        Me.dividerLabel.Text = "Server\Instance:"
        '
        'TextBoxDescription
        '
        Me.TextBoxDescription.Location = New System.Drawing.Point(3, 156)
        Me.TextBoxDescription.Multiline = True
        Me.TextBoxDescription.Name = "TextBoxDescription"
        Me.TextBoxDescription.Size = New System.Drawing.Size(340, 75)
        Me.TextBoxDescription.TabIndex = 6
        '
        'TextBoxServerName
        '
        Me.TextBoxServerName.Location = New System.Drawing.Point(3, 250)
        Me.TextBoxServerName.Name = "TextBoxServerName"
        Me.TextBoxServerName.ReadOnly = True
        Me.TextBoxServerName.Size = New System.Drawing.Size(232, 20)
        Me.TextBoxServerName.TabIndex = 40
        Me.TextBoxServerName.TabStop = False
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(0, 140)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(95, 13)
        Me.Label5.TabIndex = 39
        Me.Label5.Text = "Sever description :"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(0, 234)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(83, 13)
        Me.Label2.TabIndex = 37
        Me.Label2.Text = "PSDrive Name :"
        '
        'LabelX8
        '
        Me.LabelX8.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LabelX8.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!)
        Me.LabelX8.ForeColor = System.Drawing.Color.Black
        Me.LabelX8.Location = New System.Drawing.Point(3, 2)
        Me.LabelX8.Name = "LabelX8"
        Me.LabelX8.Size = New System.Drawing.Size(340, 27)
        Me.LabelX8.TabIndex = 33
        Me.LabelX8.Text = "Enter Server information"
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.ButtonCancel)
        Me.Panel1.Controls.Add(Me.ButtonOK)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 290)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(351, 43)
        Me.Panel1.TabIndex = 69
        '
        'ButtonCancel
        '
        Me.ButtonCancel.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonCancel.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueOrb
        Me.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonCancel.Location = New System.Drawing.Point(267, 8)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Size = New System.Drawing.Size(75, 23)
        Me.ButtonCancel.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.ButtonCancel.TabIndex = 8
        Me.ButtonCancel.Text = "Cancel"
        '
        'ButtonOK
        '
        Me.ButtonOK.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonOK.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueOrb
        Me.ButtonOK.Location = New System.Drawing.Point(186, 8)
        Me.ButtonOK.Name = "ButtonOK"
        Me.ButtonOK.Size = New System.Drawing.Size(75, 23)
        Me.ButtonOK.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.ButtonOK.TabIndex = 7
        Me.ButtonOK.Text = "OK"
        '
        'FormSQLServerWizard
        '
        Me.AcceptButton = Me.ButtonOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me.ButtonCancel
        Me.ClientSize = New System.Drawing.Size(351, 333)
        Me.ControlBox = False
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.TextBoxServer)
        Me.Controls.Add(Me.PictureBoxSelectImage)
        Me.Controls.Add(Me.TextBoxServerName)
        Me.Controls.Add(Me.TextBoxKey)
        Me.Controls.Add(Me.LabelX8)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.ButtonSQLServer)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.TextboxPassword)
        Me.Controls.Add(Me.TextBoxDescription)
        Me.Controls.Add(Me.TextboxUserName)
        Me.Controls.Add(Me.dividerLabel)
        Me.Controls.Add(Me.PasswordLabel)
        Me.Controls.Add(Me.authenticationLabel)
        Me.Controls.Add(Me.UsernameLabel)
        Me.Controls.Add(Me.DropDownListAuthentication)
        Me.DoubleBuffered = True
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormSQLServerWizard"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "SQL Server Configuration"
        CType(Me.PictureBoxSelectImage, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents LabelX8 As DevComponents.DotNetBar.LabelX
    Friend WithEvents TextBoxDescription As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxServerName As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents dividerLabel As System.Windows.Forms.Label
    Friend WithEvents DropDownListAuthentication As System.Windows.Forms.ComboBox
    Friend WithEvents authenticationLabel As System.Windows.Forms.Label
    Friend WithEvents TextboxPassword As System.Windows.Forms.TextBox
    Friend WithEvents TextboxUserName As System.Windows.Forms.TextBox
    Friend WithEvents PasswordLabel As System.Windows.Forms.Label
    Friend WithEvents UsernameLabel As System.Windows.Forms.Label
    Friend WithEvents ButtonSQLServer As DevComponents.DotNetBar.ButtonX
    Friend WithEvents TextBoxKey As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents PictureBoxSelectImage As System.Windows.Forms.PictureBox
    Friend WithEvents TextBoxServer As System.Windows.Forms.TextBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents ButtonCancel As DevComponents.DotNetBar.ButtonX
    Friend WithEvents ButtonOK As DevComponents.DotNetBar.ButtonX

End Class
