<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgRemoteSetup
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
        Me.ComboBoxExCredentials = New DevComponents.DotNetBar.Controls.ComboBoxEx
        Me.ComboItem15 = New DevComponents.Editors.ComboItem
        Me.ComboItem16 = New DevComponents.Editors.ComboItem
        Me.ComboItem17 = New DevComponents.Editors.ComboItem
        Me.CheckBoxSavePassword = New System.Windows.Forms.CheckBox
        Me.btnQueryComputers = New DevComponents.DotNetBar.ButtonX
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label14 = New System.Windows.Forms.Label
        Me.TextBoxXPassword = New DevComponents.DotNetBar.Controls.TextBoxX
        Me.TextBoxXUsername = New DevComponents.DotNetBar.Controls.TextBoxX
        Me.Label13 = New System.Windows.Forms.Label
        Me.CheckBoxUseSSL = New System.Windows.Forms.CheckBox
        Me.CheckBoxHideComputerName = New System.Windows.Forms.CheckBox
        Me.ComboBoxExAuthentication = New DevComponents.DotNetBar.Controls.ComboBoxEx
        Me.ComboItem1 = New DevComponents.Editors.ComboItem
        Me.ComboItem2 = New DevComponents.Editors.ComboItem
        Me.ComboItem3 = New DevComponents.Editors.ComboItem
        Me.ComboItem4 = New DevComponents.Editors.ComboItem
        Me.ComboItem5 = New DevComponents.Editors.ComboItem
        Me.ComboItem6 = New DevComponents.Editors.ComboItem
        Me.ComboItem7 = New DevComponents.Editors.ComboItem
        Me.TextBoxXThrottleLimit = New DevComponents.DotNetBar.Controls.TextBoxX
        Me.TextBoxXPort = New DevComponents.DotNetBar.Controls.TextBoxX
        Me.TextBoxXComputers = New DevComponents.DotNetBar.Controls.TextBoxX
        Me.TextBoxXSetupName = New DevComponents.DotNetBar.Controls.TextBoxX
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label12 = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Button2 = New System.Windows.Forms.Button
        Me.OK_Button = New System.Windows.Forms.Button
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.TabPage2 = New System.Windows.Forms.TabPage
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'ComboBoxExCredentials
        '
        Me.ComboBoxExCredentials.DisplayMember = "Text"
        Me.ComboBoxExCredentials.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.ComboBoxExCredentials.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxExCredentials.FormattingEnabled = True
        Me.ComboBoxExCredentials.ItemHeight = 14
        Me.ComboBoxExCredentials.Items.AddRange(New Object() {Me.ComboItem15, Me.ComboItem16, Me.ComboItem17})
        Me.ComboBoxExCredentials.Location = New System.Drawing.Point(130, 94)
        Me.ComboBoxExCredentials.Name = "ComboBoxExCredentials"
        Me.ComboBoxExCredentials.Size = New System.Drawing.Size(283, 20)
        Me.ComboBoxExCredentials.TabIndex = 4
        '
        'ComboItem15
        '
        Me.ComboItem15.Text = "Prompt me for credentials"
        '
        'ComboItem16
        '
        Me.ComboItem16.Text = "Use current user"
        '
        'ComboItem17
        '
        Me.ComboItem17.Text = "Specify user credentials"
        '
        'CheckBoxSavePassword
        '
        Me.CheckBoxSavePassword.AutoSize = True
        Me.CheckBoxSavePassword.Location = New System.Drawing.Point(145, 173)
        Me.CheckBoxSavePassword.Name = "CheckBoxSavePassword"
        Me.CheckBoxSavePassword.Size = New System.Drawing.Size(141, 17)
        Me.CheckBoxSavePassword.TabIndex = 7
        Me.CheckBoxSavePassword.Text = "Remember my password"
        Me.CheckBoxSavePassword.UseVisualStyleBackColor = True
        '
        'btnQueryComputers
        '
        Me.btnQueryComputers.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.btnQueryComputers.ColorTable = DevComponents.DotNetBar.eButtonColor.Office2007WithBackground
        Me.btnQueryComputers.Image = My.Resources.Resources.lupe2
        Me.btnQueryComputers.Location = New System.Drawing.Point(394, 38)
        Me.btnQueryComputers.Name = "btnQueryComputers"
        Me.btnQueryComputers.ShowSubItems = False
        Me.btnQueryComputers.Size = New System.Drawing.Size(19, 19)
        Me.btnQueryComputers.TabIndex = 3
        Me.btnQueryComputers.Tooltip = "Select remote computers"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(40, 98)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(80, 13)
        Me.Label7.TabIndex = 45
        Me.Label7.Text = "Credential type:"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(66, 151)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(56, 13)
        Me.Label14.TabIndex = 29
        Me.Label14.Text = "Password:"
        Me.Label14.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TextBoxXPassword
        '
        Me.TextBoxXPassword.Border.Class = "TextBoxBorder"
        Me.TextBoxXPassword.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.TextBoxXPassword.Location = New System.Drawing.Point(143, 147)
        Me.TextBoxXPassword.Name = "TextBoxXPassword"
        Me.TextBoxXPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.TextBoxXPassword.Size = New System.Drawing.Size(270, 20)
        Me.TextBoxXPassword.TabIndex = 6
        Me.TextBoxXPassword.UseSystemPasswordChar = True
        Me.TextBoxXPassword.WatermarkText = "<Password>"
        '
        'TextBoxXUsername
        '
        Me.TextBoxXUsername.Border.Class = "TextBoxBorder"
        Me.TextBoxXUsername.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.TextBoxXUsername.Location = New System.Drawing.Point(143, 120)
        Me.TextBoxXUsername.Name = "TextBoxXUsername"
        Me.TextBoxXUsername.Size = New System.Drawing.Size(270, 20)
        Me.TextBoxXUsername.TabIndex = 5
        Me.TextBoxXUsername.WatermarkText = "<Username>"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(59, 124)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(61, 13)
        Me.Label13.TabIndex = 27
        Me.Label13.Text = "User name:"
        Me.Label13.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'CheckBoxUseSSL
        '
        Me.CheckBoxUseSSL.AutoSize = True
        Me.CheckBoxUseSSL.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CheckBoxUseSSL.Location = New System.Drawing.Point(70, 92)
        Me.CheckBoxUseSSL.Name = "CheckBoxUseSSL"
        Me.CheckBoxUseSSL.Size = New System.Drawing.Size(74, 17)
        Me.CheckBoxUseSSL.TabIndex = 13
        Me.CheckBoxUseSSL.Text = "Use SSL: "
        Me.CheckBoxUseSSL.UseVisualStyleBackColor = True
        '
        'CheckBoxHideComputerName
        '
        Me.CheckBoxHideComputerName.AutoSize = True
        Me.CheckBoxHideComputerName.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CheckBoxHideComputerName.Location = New System.Drawing.Point(14, 115)
        Me.CheckBoxHideComputerName.Name = "CheckBoxHideComputerName"
        Me.CheckBoxHideComputerName.Size = New System.Drawing.Size(130, 17)
        Me.CheckBoxHideComputerName.TabIndex = 14
        Me.CheckBoxHideComputerName.Text = "Hide computer name: "
        Me.CheckBoxHideComputerName.UseVisualStyleBackColor = True
        '
        'ComboBoxExAuthentication
        '
        Me.ComboBoxExAuthentication.DisplayMember = "Text"
        Me.ComboBoxExAuthentication.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.ComboBoxExAuthentication.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxExAuthentication.FormattingEnabled = True
        Me.ComboBoxExAuthentication.ItemHeight = 14
        Me.ComboBoxExAuthentication.Items.AddRange(New Object() {Me.ComboItem1, Me.ComboItem2, Me.ComboItem3, Me.ComboItem4, Me.ComboItem5, Me.ComboItem6, Me.ComboItem7})
        Me.ComboBoxExAuthentication.Location = New System.Drawing.Point(131, 10)
        Me.ComboBoxExAuthentication.Name = "ComboBoxExAuthentication"
        Me.ComboBoxExAuthentication.Size = New System.Drawing.Size(285, 20)
        Me.ComboBoxExAuthentication.TabIndex = 9
        '
        'ComboItem1
        '
        Me.ComboItem1.Text = "Default"
        '
        'ComboItem2
        '
        Me.ComboItem2.Text = "Basic"
        '
        'ComboItem3
        '
        Me.ComboItem3.Text = "Credssp"
        '
        'ComboItem4
        '
        Me.ComboItem4.Text = "Digest"
        '
        'ComboItem5
        '
        Me.ComboItem5.Text = "Kerberos"
        '
        'ComboItem6
        '
        Me.ComboItem6.Text = "Negotiate"
        '
        'ComboItem7
        '
        Me.ComboItem7.Text = "NegotiateWithImplicitCredential"
        '
        'TextBoxXThrottleLimit
        '
        Me.TextBoxXThrottleLimit.Border.Class = "TextBoxBorder"
        Me.TextBoxXThrottleLimit.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.TextBoxXThrottleLimit.Location = New System.Drawing.Point(131, 62)
        Me.TextBoxXThrottleLimit.Name = "TextBoxXThrottleLimit"
        Me.TextBoxXThrottleLimit.Size = New System.Drawing.Size(38, 20)
        Me.TextBoxXThrottleLimit.TabIndex = 11
        '
        'TextBoxXPort
        '
        Me.TextBoxXPort.Border.Class = "TextBoxBorder"
        Me.TextBoxXPort.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.TextBoxXPort.Location = New System.Drawing.Point(131, 36)
        Me.TextBoxXPort.Name = "TextBoxXPort"
        Me.TextBoxXPort.Size = New System.Drawing.Size(38, 20)
        Me.TextBoxXPort.TabIndex = 10
        '
        'TextBoxXComputers
        '
        Me.TextBoxXComputers.BackColor = System.Drawing.SystemColors.Window
        Me.TextBoxXComputers.Border.Class = "TextBoxBorder"
        Me.TextBoxXComputers.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.TextBoxXComputers.Location = New System.Drawing.Point(130, 38)
        Me.TextBoxXComputers.Multiline = True
        Me.TextBoxXComputers.Name = "TextBoxXComputers"
        Me.TextBoxXComputers.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TextBoxXComputers.Size = New System.Drawing.Size(258, 50)
        Me.TextBoxXComputers.TabIndex = 2
        Me.TextBoxXComputers.WatermarkText = "<Computers - comma separated list>"
        '
        'TextBoxXSetupName
        '
        Me.TextBoxXSetupName.Border.Class = "TextBoxBorder"
        Me.TextBoxXSetupName.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.TextBoxXSetupName.Location = New System.Drawing.Point(130, 12)
        Me.TextBoxXSetupName.Name = "TextBoxXSetupName"
        Me.TextBoxXSetupName.Size = New System.Drawing.Size(285, 20)
        Me.TextBoxXSetupName.TabIndex = 0
        Me.TextBoxXSetupName.WatermarkText = "<Configuration Name>"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(21, 16)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(101, 13)
        Me.Label2.TabIndex = 26
        Me.Label2.Text = "Configuration name:"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(176, 66)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(165, 13)
        Me.Label12.TabIndex = 24
        Me.Label12.Text = "(Leave it blank to use the default)"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(176, 40)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(165, 13)
        Me.Label11.TabIndex = 23
        Me.Label11.Text = "(Leave it blank to use the default)"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(57, 66)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(66, 13)
        Me.Label6.TabIndex = 18
        Me.Label6.Text = "Throttle limit:"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(94, 40)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(29, 13)
        Me.Label5.TabIndex = 16
        Me.Label5.Text = "Port:"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(62, 42)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(60, 13)
        Me.Label4.TabIndex = 10
        Me.Label4.Text = "Computers:"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(45, 14)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(78, 13)
        Me.Label3.TabIndex = 8
        Me.Label3.Text = "Authentication:"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Button2
        '
        Me.Button2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button2.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Button2.Location = New System.Drawing.Point(376, 11)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(67, 23)
        Me.Button2.TabIndex = 16
        Me.Button2.Text = "Cancel"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OK_Button.Location = New System.Drawing.Point(303, 11)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(67, 23)
        Me.OK_Button.TabIndex = 15
        Me.OK_Button.Text = "OK"
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Location = New System.Drawing.Point(12, 12)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(430, 235)
        Me.TabControl1.TabIndex = 22
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.ComboBoxExCredentials)
        Me.TabPage1.Controls.Add(Me.Label2)
        Me.TabPage1.Controls.Add(Me.CheckBoxSavePassword)
        Me.TabPage1.Controls.Add(Me.Label4)
        Me.TabPage1.Controls.Add(Me.btnQueryComputers)
        Me.TabPage1.Controls.Add(Me.TextBoxXSetupName)
        Me.TabPage1.Controls.Add(Me.Label7)
        Me.TabPage1.Controls.Add(Me.TextBoxXComputers)
        Me.TabPage1.Controls.Add(Me.Label14)
        Me.TabPage1.Controls.Add(Me.Label13)
        Me.TabPage1.Controls.Add(Me.TextBoxXPassword)
        Me.TabPage1.Controls.Add(Me.TextBoxXUsername)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(422, 209)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Configuration"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.ComboBoxExAuthentication)
        Me.TabPage2.Controls.Add(Me.CheckBoxUseSSL)
        Me.TabPage2.Controls.Add(Me.Label3)
        Me.TabPage2.Controls.Add(Me.CheckBoxHideComputerName)
        Me.TabPage2.Controls.Add(Me.Label5)
        Me.TabPage2.Controls.Add(Me.Label6)
        Me.TabPage2.Controls.Add(Me.TextBoxXThrottleLimit)
        Me.TabPage2.Controls.Add(Me.Label11)
        Me.TabPage2.Controls.Add(Me.TextBoxXPort)
        Me.TabPage2.Controls.Add(Me.Label12)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(422, 209)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Advanced Settings"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.Button2)
        Me.Panel1.Controls.Add(Me.OK_Button)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 254)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(452, 45)
        Me.Panel1.TabIndex = 23
        '
        'dlgRemoteSetup
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me.Button2
        Me.ClientSize = New System.Drawing.Size(452, 299)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.TabControl1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgRemoteSetup"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Edit Remote Configuration"
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents TextBoxXSetupName As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents ComboBoxExAuthentication As DevComponents.DotNetBar.Controls.ComboBoxEx
    Friend WithEvents TextBoxXThrottleLimit As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents TextBoxXPort As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents TextBoxXComputers As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents TextBoxXPassword As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents TextBoxXUsername As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents CheckBoxUseSSL As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxHideComputerName As System.Windows.Forms.CheckBox
    Friend WithEvents ComboItem1 As DevComponents.Editors.ComboItem
    Friend WithEvents ComboItem2 As DevComponents.Editors.ComboItem
    Friend WithEvents ComboItem3 As DevComponents.Editors.ComboItem
    Friend WithEvents ComboItem4 As DevComponents.Editors.ComboItem
    Friend WithEvents ComboItem5 As DevComponents.Editors.ComboItem
    Friend WithEvents ComboItem6 As DevComponents.Editors.ComboItem
    Friend WithEvents ComboItem7 As DevComponents.Editors.ComboItem
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents btnQueryComputers As DevComponents.DotNetBar.ButtonX
    Friend WithEvents CheckBoxSavePassword As System.Windows.Forms.CheckBox
    Friend WithEvents ComboBoxExCredentials As DevComponents.DotNetBar.Controls.ComboBoxEx
    Friend WithEvents ComboItem15 As DevComponents.Editors.ComboItem
    Friend WithEvents ComboItem16 As DevComponents.Editors.ComboItem
    Friend WithEvents ComboItem17 As DevComponents.Editors.ComboItem
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents Panel1 As System.Windows.Forms.Panel

End Class
