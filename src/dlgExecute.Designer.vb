<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgExecute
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
    Me.OK_Button = New System.Windows.Forms.Button()
    Me.ButtonCancel = New System.Windows.Forms.Button()
    Me.Label1 = New System.Windows.Forms.Label()
    Me.Label13 = New System.Windows.Forms.Label()
    Me.ComboBoxExSetup = New DevComponents.DotNetBar.Controls.ComboBoxEx()
    Me.Label14 = New System.Windows.Forms.Label()
    Me.TextBoxXPassword = New DevComponents.DotNetBar.Controls.TextBoxX()
    Me.TextBoxXUsername = New DevComponents.DotNetBar.Controls.TextBoxX()
    Me.Label7 = New System.Windows.Forms.Label()
    Me.CheckBoxUseSSL = New System.Windows.Forms.CheckBox()
    Me.CheckBoxHideComputerName = New System.Windows.Forms.CheckBox()
    Me.ComboBoxExAuthentication = New DevComponents.DotNetBar.Controls.ComboBoxEx()
    Me.ComboItem1 = New DevComponents.Editors.ComboItem()
    Me.ComboItem2 = New DevComponents.Editors.ComboItem()
    Me.ComboItem3 = New DevComponents.Editors.ComboItem()
    Me.ComboItem4 = New DevComponents.Editors.ComboItem()
    Me.ComboItem5 = New DevComponents.Editors.ComboItem()
    Me.ComboItem6 = New DevComponents.Editors.ComboItem()
    Me.ComboItem7 = New DevComponents.Editors.ComboItem()
    Me.TextBoxXThrottleLimit = New DevComponents.DotNetBar.Controls.TextBoxX()
    Me.TextBoxXPort = New DevComponents.DotNetBar.Controls.TextBoxX()
    Me.Label12 = New System.Windows.Forms.Label()
    Me.Label3 = New System.Windows.Forms.Label()
    Me.Label6 = New System.Windows.Forms.Label()
    Me.Label5 = New System.Windows.Forms.Label()
    Me.Label8 = New System.Windows.Forms.Label()
    Me.btnQueryComputers = New DevComponents.DotNetBar.ButtonX()
    Me.TextBoxXComputers = New DevComponents.DotNetBar.Controls.TextBoxX()
    Me.Label4 = New System.Windows.Forms.Label()
    Me.TextBoxXArgumentList = New DevComponents.DotNetBar.Controls.TextBoxX()
    Me.Label2 = New System.Windows.Forms.Label()
    Me.ComboBoxExCredentials = New DevComponents.DotNetBar.Controls.ComboBoxEx()
    Me.ComboItem15 = New DevComponents.Editors.ComboItem()
    Me.ComboItem16 = New DevComponents.Editors.ComboItem()
    Me.ComboItem17 = New DevComponents.Editors.ComboItem()
    Me.ButtonXSaveConfig = New DevComponents.DotNetBar.ButtonX()
    Me.CheckBoxRunSilent = New System.Windows.Forms.CheckBox()
    Me.TabControl1 = New System.Windows.Forms.TabControl()
    Me.TabPage1 = New System.Windows.Forms.TabPage()
    Me.TabPage2 = New System.Windows.Forms.TabPage()
    Me.Panel1 = New System.Windows.Forms.Panel()
    Me.TabControl1.SuspendLayout
    Me.TabPage1.SuspendLayout
    Me.TabPage2.SuspendLayout
    Me.Panel1.SuspendLayout
    Me.SuspendLayout
    '
    'OK_Button
    '
    Me.OK_Button.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
    Me.OK_Button.Location = New System.Drawing.Point(310, 11)
    Me.OK_Button.Name = "OK_Button"
    Me.OK_Button.Size = New System.Drawing.Size(67, 23)
    Me.OK_Button.TabIndex = 0
    Me.OK_Button.Text = "Execute"
    '
    'ButtonCancel
    '
    Me.ButtonCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
    Me.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
    Me.ButtonCancel.Location = New System.Drawing.Point(383, 11)
    Me.ButtonCancel.Name = "ButtonCancel"
    Me.ButtonCancel.Size = New System.Drawing.Size(67, 23)
    Me.ButtonCancel.TabIndex = 18
    Me.ButtonCancel.Text = "Cancel"
    Me.ButtonCancel.UseVisualStyleBackColor = true
    '
    'Label1
    '
    Me.Label1.AutoSize = true
    Me.Label1.Location = New System.Drawing.Point(48, 40)
    Me.Label1.Name = "Label1"
    Me.Label1.Size = New System.Drawing.Size(70, 13)
    Me.Label1.TabIndex = 1
    Me.Label1.Text = "Argument list:"
    Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
    '
    'Label13
    '
    Me.Label13.AutoSize = true
    Me.Label13.Location = New System.Drawing.Point(19, 15)
    Me.Label13.Name = "Label13"
    Me.Label13.Size = New System.Drawing.Size(101, 13)
    Me.Label13.TabIndex = 28
    Me.Label13.Text = "Configuration name:"
    Me.Label13.TextAlign = System.Drawing.ContentAlignment.MiddleRight
    '
    'ComboBoxExSetup
    '
    Me.ComboBoxExSetup.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Append
    Me.ComboBoxExSetup.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
    Me.ComboBoxExSetup.DisplayMember = "Text"
    Me.ComboBoxExSetup.FlatStyle = System.Windows.Forms.FlatStyle.Standard
    Me.ComboBoxExSetup.FormattingEnabled = true
    Me.ComboBoxExSetup.ItemHeight = 13
    Me.ComboBoxExSetup.Location = New System.Drawing.Point(128, 12)
    Me.ComboBoxExSetup.Name = "ComboBoxExSetup"
    Me.ComboBoxExSetup.Size = New System.Drawing.Size(264, 21)
    Me.ComboBoxExSetup.TabIndex = 1
    '
    'Label14
    '
    Me.Label14.AutoSize = true
    Me.Label14.Location = New System.Drawing.Point(67, 180)
    Me.Label14.Name = "Label14"
    Me.Label14.Size = New System.Drawing.Size(56, 13)
    Me.Label14.TabIndex = 38
    Me.Label14.Text = "Password:"
    Me.Label14.TextAlign = System.Drawing.ContentAlignment.MiddleRight
    '
    'TextBoxXPassword
    '
    '
    '
    '
    Me.TextBoxXPassword.Border.Class = "TextBoxBorder"
    Me.TextBoxXPassword.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
    Me.TextBoxXPassword.Enabled = false
    Me.TextBoxXPassword.Location = New System.Drawing.Point(142, 178)
    Me.TextBoxXPassword.Name = "TextBoxXPassword"
    Me.TextBoxXPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
    Me.TextBoxXPassword.Size = New System.Drawing.Size(277, 20)
    Me.TextBoxXPassword.TabIndex = 8
    Me.TextBoxXPassword.UseSystemPasswordChar = true
    '
    'TextBoxXUsername
    '
    '
    '
    '
    Me.TextBoxXUsername.Border.Class = "TextBoxBorder"
    Me.TextBoxXUsername.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
    Me.TextBoxXUsername.Enabled = false
    Me.TextBoxXUsername.Location = New System.Drawing.Point(142, 152)
    Me.TextBoxXUsername.Name = "TextBoxXUsername"
    Me.TextBoxXUsername.Size = New System.Drawing.Size(277, 20)
    Me.TextBoxXUsername.TabIndex = 7
    '
    'Label7
    '
    Me.Label7.AutoSize = true
    Me.Label7.Location = New System.Drawing.Point(59, 154)
    Me.Label7.Name = "Label7"
    Me.Label7.Size = New System.Drawing.Size(61, 13)
    Me.Label7.TabIndex = 37
    Me.Label7.Text = "User name:"
    Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleRight
    '
    'CheckBoxUseSSL
    '
    Me.CheckBoxUseSSL.AutoSize = true
    Me.CheckBoxUseSSL.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
    Me.CheckBoxUseSSL.Location = New System.Drawing.Point(66, 91)
    Me.CheckBoxUseSSL.Name = "CheckBoxUseSSL"
    Me.CheckBoxUseSSL.Size = New System.Drawing.Size(74, 17)
    Me.CheckBoxUseSSL.TabIndex = 14
    Me.CheckBoxUseSSL.Text = "Use SSL: "
    Me.CheckBoxUseSSL.UseVisualStyleBackColor = true
    '
    'CheckBoxHideComputerName
    '
    Me.CheckBoxHideComputerName.AutoSize = true
    Me.CheckBoxHideComputerName.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
    Me.CheckBoxHideComputerName.Location = New System.Drawing.Point(10, 114)
    Me.CheckBoxHideComputerName.Name = "CheckBoxHideComputerName"
    Me.CheckBoxHideComputerName.Size = New System.Drawing.Size(130, 17)
    Me.CheckBoxHideComputerName.TabIndex = 15
    Me.CheckBoxHideComputerName.Text = "Hide computer name: "
    Me.CheckBoxHideComputerName.UseVisualStyleBackColor = true
    '
    'ComboBoxExAuthentication
    '
    Me.ComboBoxExAuthentication.DisplayMember = "Text"
    Me.ComboBoxExAuthentication.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
    Me.ComboBoxExAuthentication.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
    Me.ComboBoxExAuthentication.FormattingEnabled = true
    Me.ComboBoxExAuthentication.ItemHeight = 14
    Me.ComboBoxExAuthentication.Items.AddRange(New Object() {Me.ComboItem1, Me.ComboItem2, Me.ComboItem3, Me.ComboItem4, Me.ComboItem5, Me.ComboItem6, Me.ComboItem7})
    Me.ComboBoxExAuthentication.Location = New System.Drawing.Point(126, 12)
    Me.ComboBoxExAuthentication.Name = "ComboBoxExAuthentication"
    Me.ComboBoxExAuthentication.Size = New System.Drawing.Size(291, 20)
    Me.ComboBoxExAuthentication.TabIndex = 10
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
    '
    '
    '
    Me.TextBoxXThrottleLimit.Border.Class = "TextBoxBorder"
    Me.TextBoxXThrottleLimit.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
    Me.TextBoxXThrottleLimit.Location = New System.Drawing.Point(126, 64)
    Me.TextBoxXThrottleLimit.Name = "TextBoxXThrottleLimit"
    Me.TextBoxXThrottleLimit.Size = New System.Drawing.Size(38, 20)
    Me.TextBoxXThrottleLimit.TabIndex = 12
    '
    'TextBoxXPort
    '
    '
    '
    '
    Me.TextBoxXPort.Border.Class = "TextBoxBorder"
    Me.TextBoxXPort.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
    Me.TextBoxXPort.Location = New System.Drawing.Point(126, 38)
    Me.TextBoxXPort.Name = "TextBoxXPort"
    Me.TextBoxXPort.Size = New System.Drawing.Size(38, 20)
    Me.TextBoxXPort.TabIndex = 11
    '
    'Label12
    '
    Me.Label12.AutoSize = true
    Me.Label12.Location = New System.Drawing.Point(171, 66)
    Me.Label12.Name = "Label12"
    Me.Label12.Size = New System.Drawing.Size(165, 13)
    Me.Label12.TabIndex = 52
    Me.Label12.Text = "(Leave it blank to use the default)"
    '
    'Label3
    '
    Me.Label3.AutoSize = true
    Me.Label3.Location = New System.Drawing.Point(171, 40)
    Me.Label3.Name = "Label3"
    Me.Label3.Size = New System.Drawing.Size(165, 13)
    Me.Label3.TabIndex = 51
    Me.Label3.Text = "(Leave it blank to use the default)"
    '
    'Label6
    '
    Me.Label6.AutoSize = true
    Me.Label6.Location = New System.Drawing.Point(50, 66)
    Me.Label6.Name = "Label6"
    Me.Label6.Size = New System.Drawing.Size(66, 13)
    Me.Label6.TabIndex = 50
    Me.Label6.Text = "Throttle limit:"
    Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleRight
    '
    'Label5
    '
    Me.Label5.AutoSize = true
    Me.Label5.Location = New System.Drawing.Point(91, 40)
    Me.Label5.Name = "Label5"
    Me.Label5.Size = New System.Drawing.Size(29, 13)
    Me.Label5.TabIndex = 49
    Me.Label5.Text = "Port:"
    Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
    '
    'Label8
    '
    Me.Label8.AutoSize = true
    Me.Label8.Location = New System.Drawing.Point(42, 14)
    Me.Label8.Name = "Label8"
    Me.Label8.Size = New System.Drawing.Size(78, 13)
    Me.Label8.TabIndex = 48
    Me.Label8.Text = "Authentication:"
    Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleRight
    '
    'btnQueryComputers
    '
    Me.btnQueryComputers.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
    Me.btnQueryComputers.ColorTable = CType(3, DevComponents.DotNetBar.eButtonColor)
    Me.btnQueryComputers.Image = My.Resources.Resources.lupe2
    Me.btnQueryComputers.Location = New System.Drawing.Point(398, 65)
    Me.btnQueryComputers.Name = "btnQueryComputers"
    Me.btnQueryComputers.ShowSubItems = false
    Me.btnQueryComputers.Size = New System.Drawing.Size(21, 19)
    Me.btnQueryComputers.TabIndex = 5
    Me.btnQueryComputers.Tooltip = "Select remote computers"
    '
    'TextBoxXComputers
    '
    Me.TextBoxXComputers.BackColor = System.Drawing.SystemColors.Window
    '
    '
    '
    Me.TextBoxXComputers.Border.Class = "TextBoxBorder"
    Me.TextBoxXComputers.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
    Me.TextBoxXComputers.Location = New System.Drawing.Point(128, 64)
    Me.TextBoxXComputers.Multiline = true
    Me.TextBoxXComputers.Name = "TextBoxXComputers"
    Me.TextBoxXComputers.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
    Me.TextBoxXComputers.Size = New System.Drawing.Size(264, 56)
    Me.TextBoxXComputers.TabIndex = 4
    '
    'Label4
    '
    Me.Label4.AutoSize = true
    Me.Label4.Location = New System.Drawing.Point(58, 68)
    Me.Label4.Name = "Label4"
    Me.Label4.Size = New System.Drawing.Size(60, 13)
    Me.Label4.TabIndex = 60
    Me.Label4.Text = "Computers:"
    Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
    '
    'TextBoxXArgumentList
    '
    '
    '
    '
    Me.TextBoxXArgumentList.Border.Class = "TextBoxBorder"
    Me.TextBoxXArgumentList.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
    Me.TextBoxXArgumentList.Location = New System.Drawing.Point(128, 38)
    Me.TextBoxXArgumentList.Name = "TextBoxXArgumentList"
    Me.TextBoxXArgumentList.Size = New System.Drawing.Size(291, 20)
    Me.TextBoxXArgumentList.TabIndex = 3
    Me.TextBoxXArgumentList.WatermarkText = "<Separate arguments with commas>"
    '
    'Label2
    '
    Me.Label2.AutoSize = true
    Me.Label2.Location = New System.Drawing.Point(38, 126)
    Me.Label2.Name = "Label2"
    Me.Label2.Size = New System.Drawing.Size(80, 13)
    Me.Label2.TabIndex = 65
    Me.Label2.Text = "Credential type:"
    Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
    '
    'ComboBoxExCredentials
    '
    Me.ComboBoxExCredentials.DisplayMember = "Text"
    Me.ComboBoxExCredentials.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
    Me.ComboBoxExCredentials.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
    Me.ComboBoxExCredentials.Enabled = false
    Me.ComboBoxExCredentials.FormattingEnabled = true
    Me.ComboBoxExCredentials.ItemHeight = 14
    Me.ComboBoxExCredentials.Items.AddRange(New Object() {Me.ComboItem15, Me.ComboItem16, Me.ComboItem17})
    Me.ComboBoxExCredentials.Location = New System.Drawing.Point(128, 126)
    Me.ComboBoxExCredentials.Name = "ComboBoxExCredentials"
    Me.ComboBoxExCredentials.Size = New System.Drawing.Size(291, 20)
    Me.ComboBoxExCredentials.TabIndex = 6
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
    'ButtonXSaveConfig
    '
    Me.ButtonXSaveConfig.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
    Me.ButtonXSaveConfig.ColorTable = CType(3, DevComponents.DotNetBar.eButtonColor)
    Me.ButtonXSaveConfig.Image = My.Resources.Resources.save
    Me.ButtonXSaveConfig.Location = New System.Drawing.Point(398, 13)
    Me.ButtonXSaveConfig.Name = "ButtonXSaveConfig"
    Me.ButtonXSaveConfig.ShowSubItems = false
    Me.ButtonXSaveConfig.Size = New System.Drawing.Size(21, 19)
    Me.ButtonXSaveConfig.TabIndex = 2
    Me.ButtonXSaveConfig.Tooltip = "Save the current remote settings to your Remoting Configurations"
    '
    'CheckBoxRunSilent
    '
    Me.CheckBoxRunSilent.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left),System.Windows.Forms.AnchorStyles)
    Me.CheckBoxRunSilent.AutoSize = true
    Me.CheckBoxRunSilent.Location = New System.Drawing.Point(12, 15)
    Me.CheckBoxRunSilent.Name = "CheckBoxRunSilent"
    Me.CheckBoxRunSilent.Size = New System.Drawing.Size(101, 17)
    Me.CheckBoxRunSilent.TabIndex = 16
    Me.CheckBoxRunSilent.Text = "Echo Command"
    Me.CheckBoxRunSilent.UseVisualStyleBackColor = true
    '
    'TabControl1
    '
    Me.TabControl1.Controls.Add(Me.TabPage1)
    Me.TabControl1.Controls.Add(Me.TabPage2)
    Me.TabControl1.Location = New System.Drawing.Point(12, 12)
    Me.TabControl1.Name = "TabControl1"
    Me.TabControl1.SelectedIndex = 0
    Me.TabControl1.Size = New System.Drawing.Size(440, 264)
    Me.TabControl1.TabIndex = 65
    '
    'TabPage1
    '
    Me.TabPage1.BackColor = System.Drawing.Color.Transparent
    Me.TabPage1.Controls.Add(Me.Label2)
    Me.TabPage1.Controls.Add(Me.Label13)
    Me.TabPage1.Controls.Add(Me.ComboBoxExCredentials)
    Me.TabPage1.Controls.Add(Me.Label4)
    Me.TabPage1.Controls.Add(Me.ButtonXSaveConfig)
    Me.TabPage1.Controls.Add(Me.TextBoxXComputers)
    Me.TabPage1.Controls.Add(Me.TextBoxXUsername)
    Me.TabPage1.Controls.Add(Me.ComboBoxExSetup)
    Me.TabPage1.Controls.Add(Me.Label14)
    Me.TabPage1.Controls.Add(Me.btnQueryComputers)
    Me.TabPage1.Controls.Add(Me.Label1)
    Me.TabPage1.Controls.Add(Me.TextBoxXPassword)
    Me.TabPage1.Controls.Add(Me.Label7)
    Me.TabPage1.Controls.Add(Me.TextBoxXArgumentList)
    Me.TabPage1.Location = New System.Drawing.Point(4, 22)
    Me.TabPage1.Name = "TabPage1"
    Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
    Me.TabPage1.Size = New System.Drawing.Size(432, 238)
    Me.TabPage1.TabIndex = 0
    Me.TabPage1.Text = "Configuration"
    Me.TabPage1.UseVisualStyleBackColor = true
    '
    'TabPage2
    '
    Me.TabPage2.Controls.Add(Me.Label8)
    Me.TabPage2.Controls.Add(Me.Label6)
    Me.TabPage2.Controls.Add(Me.CheckBoxUseSSL)
    Me.TabPage2.Controls.Add(Me.Label3)
    Me.TabPage2.Controls.Add(Me.CheckBoxHideComputerName)
    Me.TabPage2.Controls.Add(Me.Label5)
    Me.TabPage2.Controls.Add(Me.ComboBoxExAuthentication)
    Me.TabPage2.Controls.Add(Me.Label12)
    Me.TabPage2.Controls.Add(Me.TextBoxXThrottleLimit)
    Me.TabPage2.Controls.Add(Me.TextBoxXPort)
    Me.TabPage2.Location = New System.Drawing.Point(4, 22)
    Me.TabPage2.Name = "TabPage2"
    Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
    Me.TabPage2.Size = New System.Drawing.Size(432, 238)
    Me.TabPage2.TabIndex = 1
    Me.TabPage2.Text = "Advanced Settings"
    Me.TabPage2.UseVisualStyleBackColor = true
    '
    'Panel1
    '
    Me.Panel1.Controls.Add(Me.ButtonCancel)
    Me.Panel1.Controls.Add(Me.OK_Button)
    Me.Panel1.Controls.Add(Me.CheckBoxRunSilent)
    Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
    Me.Panel1.Location = New System.Drawing.Point(0, 285)
    Me.Panel1.Name = "Panel1"
    Me.Panel1.Size = New System.Drawing.Size(462, 46)
    Me.Panel1.TabIndex = 66
    '
    'dlgExecute
    '
    Me.AcceptButton = Me.OK_Button
    Me.AutoScaleDimensions = New System.Drawing.SizeF(96!, 96!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
    Me.CancelButton = Me.ButtonCancel
    Me.ClientSize = New System.Drawing.Size(462, 331)
    Me.Controls.Add(Me.Panel1)
    Me.Controls.Add(Me.TabControl1)
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
    Me.KeyPreview = true
    Me.MaximizeBox = false
    Me.MinimizeBox = false
    Me.Name = "dlgExecute"
    Me.ShowInTaskbar = false
    Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
    Me.Text = "Execute Scripts Remotely"
    Me.TabControl1.ResumeLayout(false)
    Me.TabPage1.ResumeLayout(false)
    Me.TabPage1.PerformLayout
    Me.TabPage2.ResumeLayout(false)
    Me.TabPage2.PerformLayout
    Me.Panel1.ResumeLayout(false)
    Me.Panel1.PerformLayout
    Me.ResumeLayout(false)

End Sub
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents ButtonCancel As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ComboBoxExSetup As DevComponents.DotNetBar.Controls.ComboBoxEx
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents TextBoxXPassword As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents TextBoxXUsername As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents CheckBoxUseSSL As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxHideComputerName As System.Windows.Forms.CheckBox
    Friend WithEvents ComboBoxExAuthentication As DevComponents.DotNetBar.Controls.ComboBoxEx
    Friend WithEvents ComboItem1 As DevComponents.Editors.ComboItem
    Friend WithEvents ComboItem2 As DevComponents.Editors.ComboItem
    Friend WithEvents ComboItem3 As DevComponents.Editors.ComboItem
    Friend WithEvents ComboItem4 As DevComponents.Editors.ComboItem
    Friend WithEvents ComboItem5 As DevComponents.Editors.ComboItem
    Friend WithEvents ComboItem6 As DevComponents.Editors.ComboItem
    Friend WithEvents ComboItem7 As DevComponents.Editors.ComboItem
    Friend WithEvents TextBoxXThrottleLimit As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents TextBoxXPort As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents btnQueryComputers As DevComponents.DotNetBar.ButtonX
    Friend WithEvents TextBoxXComputers As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents TextBoxXArgumentList As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents ButtonXSaveConfig As DevComponents.DotNetBar.ButtonX
    Friend WithEvents ComboBoxExCredentials As DevComponents.DotNetBar.Controls.ComboBoxEx
    Friend WithEvents ComboItem15 As DevComponents.Editors.ComboItem
    Friend WithEvents ComboItem16 As DevComponents.Editors.ComboItem
    Friend WithEvents ComboItem17 As DevComponents.Editors.ComboItem
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents CheckBoxRunSilent As System.Windows.Forms.CheckBox
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents Panel1 As System.Windows.Forms.Panel

End Class
