<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class controlSMTPEmailConfig
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Me.labelX1 = New DevComponents.DotNetBar.LabelX
        Me.labelX2 = New DevComponents.DotNetBar.LabelX
        Me.labelX3 = New DevComponents.DotNetBar.LabelX
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.TextBoxXServer = New DevComponents.DotNetBar.Controls.TextBoxX
        Me.TextBoxXPort = New DevComponents.DotNetBar.Controls.TextBoxX
        Me.TextBoxXTimeout = New DevComponents.DotNetBar.Controls.TextBoxX
        Me.TextBoxXSenderName = New DevComponents.DotNetBar.Controls.TextBoxX
        Me.TextBoxXSenderAddress = New DevComponents.DotNetBar.Controls.TextBoxX
        Me.TextBoxXUserName = New DevComponents.DotNetBar.Controls.TextBoxX
        Me.TextBoxXPassword = New DevComponents.DotNetBar.Controls.TextBoxX
        Me.CheckBoxUseSSL = New System.Windows.Forms.CheckBox
        Me.CheckBoxRequiresAuthentication = New System.Windows.Forms.CheckBox
        Me.SuspendLayout()
        '
        'labelX1
        '
        Me.labelX1.BackColor = System.Drawing.SystemColors.Control
        Me.labelX1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.labelX1.Location = New System.Drawing.Point(8, 4)
        Me.labelX1.Name = "labelX1"
        Me.labelX1.Size = New System.Drawing.Size(380, 18)
        Me.labelX1.TabIndex = 101
        Me.labelX1.Text = "Outgoing mail server (SMTP)"
        '
        'labelX2
        '
        Me.labelX2.BackColor = System.Drawing.SystemColors.Control
        Me.labelX2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.labelX2.Location = New System.Drawing.Point(8, 108)
        Me.labelX2.Name = "labelX2"
        Me.labelX2.Size = New System.Drawing.Size(380, 18)
        Me.labelX2.TabIndex = 102
        Me.labelX2.Text = "Sender"
        '
        'labelX3
        '
        Me.labelX3.BackColor = System.Drawing.SystemColors.Control
        Me.labelX3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.labelX3.Location = New System.Drawing.Point(8, 186)
        Me.labelX3.Name = "labelX3"
        Me.labelX3.Size = New System.Drawing.Size(380, 18)
        Me.labelX3.TabIndex = 103
        Me.labelX3.Text = "Logon"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(24, 29)
        Me.Label1.Name = "Label1"
        Me.Label1.TabIndex = 110
        Me.Label1.Text = "SMTP server:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(24, 55)
        Me.Label2.Name = "Label2"
        Me.Label2.TabIndex = 111
        Me.Label2.Text = "Port:"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(24, 81)
        Me.Label3.Name = "Label3"
        Me.Label3.TabIndex = 112
        Me.Label3.Text = "Timeout (seconds):"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(24, 133)
        Me.Label4.Name = "Label4"
        Me.Label4.TabIndex = 113
        Me.Label4.Text = "Name:"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(24, 159)
        Me.Label5.Name = "Label5"
        Me.Label5.TabIndex = 114
        Me.Label5.Text = "E-mail address:"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(24, 237)
        Me.Label6.Name = "Label6"
        Me.Label6.TabIndex = 115
        Me.Label6.Text = "User name:"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(24, 263)
        Me.Label7.Name = "Label7"
        Me.Label7.TabIndex = 116
        Me.Label7.Text = "Password:"
        '
        'TextBoxXServer
        '
        Me.TextBoxXServer.Border.Class = "TextBoxBorder"
        Me.TextBoxXServer.Location = New System.Drawing.Point(140, 26)
        Me.TextBoxXServer.Name = "TextBoxXServer"
        Me.TextBoxXServer.Size = New System.Drawing.Size(240, 20)
        Me.TextBoxXServer.TabIndex = 0
        Me.TextBoxXServer.WatermarkText = "<mail.company.com>"
        '
        'TextBoxXPort
        '
        Me.TextBoxXPort.Border.Class = "TextBoxBorder"
        Me.TextBoxXPort.Location = New System.Drawing.Point(140, 52)
        Me.TextBoxXPort.Name = "TextBoxXPort"
        Me.TextBoxXPort.Size = New System.Drawing.Size(60, 20)
        Me.TextBoxXPort.TabIndex = 1
        Me.TextBoxXPort.WatermarkText = "25"
        '
        'TextBoxXTimeout
        '
        Me.TextBoxXTimeout.Border.Class = "TextBoxBorder"
        Me.TextBoxXTimeout.Location = New System.Drawing.Point(140, 78)
        Me.TextBoxXTimeout.Name = "TextBoxXTimeout"
        Me.TextBoxXTimeout.Size = New System.Drawing.Size(60, 20)
        Me.TextBoxXTimeout.TabIndex = 2
        Me.TextBoxXTimeout.WatermarkText = "90"
        '
        'TextBoxXSenderName
        '
        Me.TextBoxXSenderName.Border.Class = "TextBoxBorder"
        Me.TextBoxXSenderName.Location = New System.Drawing.Point(140, 130)
        Me.TextBoxXSenderName.Name = "TextBoxXSenderName"
        Me.TextBoxXSenderName.Size = New System.Drawing.Size(240, 20)
        Me.TextBoxXSenderName.TabIndex = 4
        Me.TextBoxXSenderName.WatermarkText = "<Your name>"
        '
        'TextBoxXSenderAddress
        '
        Me.TextBoxXSenderAddress.Border.Class = "TextBoxBorder"
        Me.TextBoxXSenderAddress.Location = New System.Drawing.Point(140, 156)
        Me.TextBoxXSenderAddress.Name = "TextBoxXSenderAddress"
        Me.TextBoxXSenderAddress.Size = New System.Drawing.Size(240, 20)
        Me.TextBoxXSenderAddress.TabIndex = 5
        Me.TextBoxXSenderAddress.WatermarkText = "<myname@isp.com>"
        '
        'TextBoxXUserName
        '
        Me.TextBoxXUserName.Border.Class = "TextBoxBorder"
        Me.TextBoxXUserName.Location = New System.Drawing.Point(140, 234)
        Me.TextBoxXUserName.Name = "TextBoxXUserName"
        Me.TextBoxXUserName.Size = New System.Drawing.Size(240, 20)
        Me.TextBoxXUserName.TabIndex = 7
        Me.TextBoxXUserName.WatermarkText = "<Username>"
        '
        'TextBoxXPassword
        '
        Me.TextBoxXPassword.Border.Class = "TextBoxBorder"
        Me.TextBoxXPassword.Location = New System.Drawing.Point(140, 260)
        Me.TextBoxXPassword.Name = "TextBoxXPassword"
        Me.TextBoxXPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.TextBoxXPassword.Size = New System.Drawing.Size(240, 20)
        Me.TextBoxXPassword.TabIndex = 8
        Me.TextBoxXPassword.UseSystemPasswordChar = True
        Me.TextBoxXPassword.WatermarkText = "<Password>"
        '
        'CheckBoxUseSSL
        '
        Me.CheckBoxUseSSL.AutoSize = True
        Me.CheckBoxUseSSL.BackColor = System.Drawing.Color.Transparent
        Me.CheckBoxUseSSL.Location = New System.Drawing.Point(210, 80)
        Me.CheckBoxUseSSL.Name = "CheckBoxUseSSL"
        Me.CheckBoxUseSSL.TabIndex = 3
        Me.CheckBoxUseSSL.Text = "Use SSL"
        Me.CheckBoxUseSSL.UseVisualStyleBackColor = False
        '
        'CheckBoxRequiresAuthentication
        '
        Me.CheckBoxRequiresAuthentication.AutoSize = True
        Me.CheckBoxRequiresAuthentication.BackColor = System.Drawing.Color.Transparent
        Me.CheckBoxRequiresAuthentication.Location = New System.Drawing.Point(24, 212)
        Me.CheckBoxRequiresAuthentication.Name = "CheckBoxRequiresAuthentication"
        Me.CheckBoxRequiresAuthentication.TabIndex = 6
        Me.CheckBoxRequiresAuthentication.Text = "This server requires authentication"
        Me.CheckBoxRequiresAuthentication.UseVisualStyleBackColor = False
        '
        'controlSMTPEmailConfig
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.labelX1)
        Me.Controls.Add(Me.labelX2)
        Me.Controls.Add(Me.labelX3)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.TextBoxXServer)
        Me.Controls.Add(Me.TextBoxXPort)
        Me.Controls.Add(Me.TextBoxXTimeout)
        Me.Controls.Add(Me.TextBoxXSenderName)
        Me.Controls.Add(Me.TextBoxXSenderAddress)
        Me.Controls.Add(Me.TextBoxXUserName)
        Me.Controls.Add(Me.TextBoxXPassword)
        Me.Controls.Add(Me.CheckBoxUseSSL)
        Me.Controls.Add(Me.CheckBoxRequiresAuthentication)
        Me.Name = "controlSMTPEmailConfig"
        Me.Size = New System.Drawing.Size(400, 290)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents labelX1 As DevComponents.DotNetBar.LabelX
    Friend WithEvents labelX2 As DevComponents.DotNetBar.LabelX
    Friend WithEvents labelX3 As DevComponents.DotNetBar.LabelX
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents TextBoxXServer As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents TextBoxXPort As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents TextBoxXTimeout As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents TextBoxXSenderName As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents TextBoxXSenderAddress As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents TextBoxXUserName As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents TextBoxXPassword As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents CheckBoxUseSSL As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxRequiresAuthentication As System.Windows.Forms.CheckBox

End Class
