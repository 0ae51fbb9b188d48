<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class WizardForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(WizardForm))
        Me.Wizard1 = New DevComponents.DotNetBar.Wizard()
        Me.WizardPageStart = New DevComponents.DotNetBar.WizardPage()
        Me.LabelX7 = New DevComponents.DotNetBar.LabelX()
        Me.LabelX5 = New DevComponents.DotNetBar.LabelX()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.LabelX4 = New DevComponents.DotNetBar.LabelX()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.WizardPageExecutionPolicy = New DevComponents.DotNetBar.WizardPage()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.LinkLabel3 = New System.Windows.Forms.LinkLabel()
        Me.LabelX9 = New DevComponents.DotNetBar.LabelX()
        Me.LabelX8 = New DevComponents.DotNetBar.LabelX()
        Me.CheckBox1 = New System.Windows.Forms.CheckBox()
        Me.LabelCurrentPolicy = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.LabelX2 = New DevComponents.DotNetBar.LabelX()
        Me.RadioButton5 = New System.Windows.Forms.RadioButton()
        Me.lblUnrestricted = New DevComponents.DotNetBar.LabelX()
        Me.lblRemoteSigned = New DevComponents.DotNetBar.LabelX()
        Me.lblAllSigned = New DevComponents.DotNetBar.LabelX()
        Me.lblRestricted = New DevComponents.DotNetBar.LabelX()
        Me.RadioButton4 = New System.Windows.Forms.RadioButton()
        Me.RadioButton3 = New System.Windows.Forms.RadioButton()
        Me.RadioButton2 = New System.Windows.Forms.RadioButton()
        Me.RadioButton1 = New System.Windows.Forms.RadioButton()
        Me.WizardPageRemote = New DevComponents.DotNetBar.WizardPage()
        Me.CheckBox2 = New System.Windows.Forms.CheckBox()
        Me.LabelX3 = New DevComponents.DotNetBar.LabelX()
        Me.ButtonXAdd = New DevComponents.DotNetBar.ButtonX()
        Me.UserControlRemote1 = New UserControlRemote()
        Me.WizardPageSQL = New DevComponents.DotNetBar.WizardPage()
        Me.ButtonAddServer = New DevComponents.DotNetBar.ButtonX()
        Me.UserControlSQLExplorerSetup1 = New UserControlSQLExplorerSetup()
        Me.LabelX10 = New DevComponents.DotNetBar.LabelX()
        Me.WizardPageEmail = New DevComponents.DotNetBar.WizardPage()
        Me.LabelX1 = New DevComponents.DotNetBar.LabelX()
        Me.ControlSMTPEmailConfig1 = New controlSMTPEmailConfig()
        Me.WizardPageWarning = New DevComponents.DotNetBar.WizardPage()
        Me.LabelX6 = New DevComponents.DotNetBar.LabelX()
        Me.CheckBox3 = New System.Windows.Forms.CheckBox()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.WizardPageFinish = New DevComponents.DotNetBar.WizardPage()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.SummaryItem3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.SummaryItem2 = New System.Windows.Forms.Label()
        Me.SummaryItem1 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Wizard1.SuspendLayout()
        Me.WizardPageStart.SuspendLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.WizardPageExecutionPolicy.SuspendLayout()
        Me.WizardPageRemote.SuspendLayout()
        Me.WizardPageSQL.SuspendLayout()
        Me.WizardPageEmail.SuspendLayout()
        Me.WizardPageWarning.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.WizardPageFinish.SuspendLayout()
        Me.SuspendLayout()
        '
        'Wizard1
        '
        Me.Wizard1.BackColor = System.Drawing.Color.FromArgb(CType(CType(205, Byte), Integer), CType(CType(229, Byte), Integer), CType(CType(253, Byte), Integer))
        resources.ApplyResources(Me.Wizard1, "Wizard1")
        Me.Wizard1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Wizard1.ButtonStyle = DevComponents.DotNetBar.eWizardStyle.Office2007
        Me.Wizard1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Wizard1.FinishButtonTabIndex = 3
        '
        '
        '
        Me.Wizard1.FooterStyle.BackColor = System.Drawing.Color.Transparent
        Me.Wizard1.FooterStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.Wizard1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(15, Byte), Integer), CType(CType(57, Byte), Integer), CType(CType(129, Byte), Integer))
        Me.Wizard1.HeaderCaptionFont = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Wizard1.HeaderDescriptionFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Wizard1.HeaderDescriptionIndent = 16
        Me.Wizard1.HeaderDescriptionVisible = False
        Me.Wizard1.HeaderHeight = 45
        Me.Wizard1.HeaderImage = My.Resources.Resources.WizardIcon
        Me.Wizard1.HeaderImageVisible = False
        '
        '
        '
        Me.Wizard1.HeaderStyle.BackColor = System.Drawing.Color.Transparent
        Me.Wizard1.HeaderStyle.BackColorGradientAngle = 90
        Me.Wizard1.HeaderStyle.BorderBottom = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.Wizard1.HeaderStyle.BorderBottomColor = System.Drawing.Color.FromArgb(CType(CType(121, Byte), Integer), CType(CType(157, Byte), Integer), CType(CType(182, Byte), Integer))
        Me.Wizard1.HeaderStyle.BorderBottomWidth = 1
        Me.Wizard1.HeaderStyle.BorderColor = System.Drawing.SystemColors.Control
        Me.Wizard1.HeaderStyle.BorderLeftWidth = 1
        Me.Wizard1.HeaderStyle.BorderRightWidth = 1
        Me.Wizard1.HeaderStyle.BorderTopWidth = 1
        Me.Wizard1.HeaderStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.Wizard1.HeaderStyle.TextAlignment = DevComponents.DotNetBar.eStyleTextAlignment.Near
        Me.Wizard1.HeaderStyle.TextColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.Wizard1.HelpButtonVisible = False
        Me.Wizard1.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.Wizard1.Name = "Wizard1"
        Me.Wizard1.WizardPages.AddRange(New DevComponents.DotNetBar.WizardPage() {Me.WizardPageStart, Me.WizardPageExecutionPolicy, Me.WizardPageRemote, Me.WizardPageSQL, Me.WizardPageEmail, Me.WizardPageWarning, Me.WizardPageFinish})
        '
        'WizardPageStart
        '
        resources.ApplyResources(Me.WizardPageStart, "WizardPageStart")
        Me.WizardPageStart.BackColor = System.Drawing.Color.Transparent
        Me.WizardPageStart.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.OfficeXP
        Me.WizardPageStart.Controls.Add(Me.LabelX7)
        Me.WizardPageStart.Controls.Add(Me.LabelX5)
        Me.WizardPageStart.Controls.Add(Me.PictureBox2)
        Me.WizardPageStart.Controls.Add(Me.LabelX4)
        Me.WizardPageStart.Controls.Add(Me.Label1)
        Me.WizardPageStart.InteriorPage = False
        Me.WizardPageStart.Name = "WizardPageStart"
        Me.WizardPageStart.Style.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.WizardPageStart.StyleMouseDown.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.WizardPageStart.StyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'LabelX7
        '
        '
        '
        '
        Me.LabelX7.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        resources.ApplyResources(Me.LabelX7, "LabelX7")
        Me.LabelX7.ForeColor = System.Drawing.Color.Black
        Me.LabelX7.Name = "LabelX7"
        '
        'LabelX5
        '
        '
        '
        '
        Me.LabelX5.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        resources.ApplyResources(Me.LabelX5, "LabelX5")
        Me.LabelX5.ForeColor = System.Drawing.Color.Black
        Me.LabelX5.Name = "LabelX5"
        '
        'PictureBox2
        '
        Me.PictureBox2.Image = My.Resources.Resources.license_banner
        resources.ApplyResources(Me.PictureBox2, "PictureBox2")
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.TabStop = False
        '
        'LabelX4
        '
        '
        '
        '
        Me.LabelX4.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        resources.ApplyResources(Me.LabelX4, "LabelX4")
        Me.LabelX4.ForeColor = System.Drawing.Color.Black
        Me.LabelX4.Name = "LabelX4"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Name = "Label1"
        '
        'WizardPageExecutionPolicy
        '
        resources.ApplyResources(Me.WizardPageExecutionPolicy, "WizardPageExecutionPolicy")
        Me.WizardPageExecutionPolicy.AntiAlias = False
        Me.WizardPageExecutionPolicy.BackColor = System.Drawing.Color.Transparent
        Me.WizardPageExecutionPolicy.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.OfficeXP
        Me.WizardPageExecutionPolicy.Controls.Add(Me.Label3)
        Me.WizardPageExecutionPolicy.Controls.Add(Me.LinkLabel3)
        Me.WizardPageExecutionPolicy.Controls.Add(Me.LabelX9)
        Me.WizardPageExecutionPolicy.Controls.Add(Me.LabelX8)
        Me.WizardPageExecutionPolicy.Controls.Add(Me.CheckBox1)
        Me.WizardPageExecutionPolicy.Controls.Add(Me.LabelCurrentPolicy)
        Me.WizardPageExecutionPolicy.Controls.Add(Me.Label2)
        Me.WizardPageExecutionPolicy.Controls.Add(Me.LabelX2)
        Me.WizardPageExecutionPolicy.Controls.Add(Me.RadioButton5)
        Me.WizardPageExecutionPolicy.Controls.Add(Me.lblUnrestricted)
        Me.WizardPageExecutionPolicy.Controls.Add(Me.lblRemoteSigned)
        Me.WizardPageExecutionPolicy.Controls.Add(Me.lblAllSigned)
        Me.WizardPageExecutionPolicy.Controls.Add(Me.lblRestricted)
        Me.WizardPageExecutionPolicy.Controls.Add(Me.RadioButton4)
        Me.WizardPageExecutionPolicy.Controls.Add(Me.RadioButton3)
        Me.WizardPageExecutionPolicy.Controls.Add(Me.RadioButton2)
        Me.WizardPageExecutionPolicy.Controls.Add(Me.RadioButton1)
        Me.WizardPageExecutionPolicy.Name = "WizardPageExecutionPolicy"
        Me.WizardPageExecutionPolicy.Style.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.WizardPageExecutionPolicy.StyleMouseDown.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.WizardPageExecutionPolicy.StyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.WizardPageExecutionPolicy.TabStop = True
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.ForeColor = System.Drawing.Color.Black
        Me.Label3.Name = "Label3"
        '
        'LinkLabel3
        '
        resources.ApplyResources(Me.LinkLabel3, "LinkLabel3")
        Me.LinkLabel3.Name = "LinkLabel3"
        Me.LinkLabel3.TabStop = True
        '
        'LabelX9
        '
        '
        '
        '
        Me.LabelX9.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        resources.ApplyResources(Me.LabelX9, "LabelX9")
        Me.LabelX9.ForeColor = System.Drawing.Color.Black
        Me.LabelX9.Name = "LabelX9"
        '
        'LabelX8
        '
        '
        '
        '
        Me.LabelX8.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        resources.ApplyResources(Me.LabelX8, "LabelX8")
        Me.LabelX8.ForeColor = System.Drawing.Color.Black
        Me.LabelX8.Name = "LabelX8"
        '
        'CheckBox1
        '
        resources.ApplyResources(Me.CheckBox1, "CheckBox1")
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.UseVisualStyleBackColor = True
        '
        'LabelCurrentPolicy
        '
        resources.ApplyResources(Me.LabelCurrentPolicy, "LabelCurrentPolicy")
        Me.LabelCurrentPolicy.BackColor = System.Drawing.SystemColors.Highlight
        Me.LabelCurrentPolicy.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LabelCurrentPolicy.ForeColor = System.Drawing.SystemColors.Info
        Me.LabelCurrentPolicy.Name = "LabelCurrentPolicy"
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.ForeColor = System.Drawing.Color.Black
        Me.Label2.Name = "Label2"
        '
        'LabelX2
        '
        '
        '
        '
        Me.LabelX2.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        resources.ApplyResources(Me.LabelX2, "LabelX2")
        Me.LabelX2.ForeColor = System.Drawing.Color.Black
        Me.LabelX2.Name = "LabelX2"
        Me.LabelX2.TextLineAlignment = System.Drawing.StringAlignment.Near
        Me.LabelX2.WordWrap = True
        '
        'RadioButton5
        '
        resources.ApplyResources(Me.RadioButton5, "RadioButton5")
        Me.RadioButton5.ForeColor = System.Drawing.Color.Black
        Me.RadioButton5.Name = "RadioButton5"
        Me.RadioButton5.UseVisualStyleBackColor = True
        '
        'lblUnrestricted
        '
        '
        '
        '
        Me.lblUnrestricted.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        resources.ApplyResources(Me.lblUnrestricted, "lblUnrestricted")
        Me.lblUnrestricted.ForeColor = System.Drawing.Color.Black
        Me.lblUnrestricted.Name = "lblUnrestricted"
        Me.lblUnrestricted.TextLineAlignment = System.Drawing.StringAlignment.Near
        Me.lblUnrestricted.WordWrap = True
        '
        'lblRemoteSigned
        '
        '
        '
        '
        Me.lblRemoteSigned.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        resources.ApplyResources(Me.lblRemoteSigned, "lblRemoteSigned")
        Me.lblRemoteSigned.ForeColor = System.Drawing.Color.Black
        Me.lblRemoteSigned.Name = "lblRemoteSigned"
        Me.lblRemoteSigned.TextLineAlignment = System.Drawing.StringAlignment.Near
        Me.lblRemoteSigned.WordWrap = True
        '
        'lblAllSigned
        '
        '
        '
        '
        Me.lblAllSigned.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        resources.ApplyResources(Me.lblAllSigned, "lblAllSigned")
        Me.lblAllSigned.ForeColor = System.Drawing.Color.Black
        Me.lblAllSigned.Name = "lblAllSigned"
        Me.lblAllSigned.TextLineAlignment = System.Drawing.StringAlignment.Near
        Me.lblAllSigned.WordWrap = True
        '
        'lblRestricted
        '
        Me.lblRestricted.BackColor = System.Drawing.Color.Transparent
        '
        '
        '
        Me.lblRestricted.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        resources.ApplyResources(Me.lblRestricted, "lblRestricted")
        Me.lblRestricted.ForeColor = System.Drawing.Color.Black
        Me.lblRestricted.Name = "lblRestricted"
        Me.lblRestricted.TextLineAlignment = System.Drawing.StringAlignment.Near
        Me.lblRestricted.WordWrap = True
        '
        'RadioButton4
        '
        resources.ApplyResources(Me.RadioButton4, "RadioButton4")
        Me.RadioButton4.Checked = True
        Me.RadioButton4.ForeColor = System.Drawing.Color.Black
        Me.RadioButton4.Name = "RadioButton4"
        Me.RadioButton4.TabStop = True
        Me.RadioButton4.UseVisualStyleBackColor = True
        '
        'RadioButton3
        '
        resources.ApplyResources(Me.RadioButton3, "RadioButton3")
        Me.RadioButton3.ForeColor = System.Drawing.Color.Black
        Me.RadioButton3.Name = "RadioButton3"
        Me.RadioButton3.UseVisualStyleBackColor = True
        '
        'RadioButton2
        '
        resources.ApplyResources(Me.RadioButton2, "RadioButton2")
        Me.RadioButton2.ForeColor = System.Drawing.Color.Black
        Me.RadioButton2.Name = "RadioButton2"
        Me.RadioButton2.UseVisualStyleBackColor = True
        '
        'RadioButton1
        '
        resources.ApplyResources(Me.RadioButton1, "RadioButton1")
        Me.RadioButton1.ForeColor = System.Drawing.Color.Black
        Me.RadioButton1.Name = "RadioButton1"
        Me.RadioButton1.UseVisualStyleBackColor = True
        '
        'WizardPageRemote
        '
        resources.ApplyResources(Me.WizardPageRemote, "WizardPageRemote")
        Me.WizardPageRemote.AntiAlias = False
        Me.WizardPageRemote.BackColor = System.Drawing.Color.Transparent
        Me.WizardPageRemote.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.OfficeXP
        Me.WizardPageRemote.Controls.Add(Me.CheckBox2)
        Me.WizardPageRemote.Controls.Add(Me.LabelX3)
        Me.WizardPageRemote.Controls.Add(Me.ButtonXAdd)
        Me.WizardPageRemote.Controls.Add(Me.UserControlRemote1)
        Me.WizardPageRemote.Name = "WizardPageRemote"
        Me.WizardPageRemote.Style.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.WizardPageRemote.StyleMouseDown.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.WizardPageRemote.StyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'CheckBox2
        '
        resources.ApplyResources(Me.CheckBox2, "CheckBox2")
        Me.CheckBox2.Name = "CheckBox2"
        Me.CheckBox2.UseVisualStyleBackColor = True
        '
        'LabelX3
        '
        '
        '
        '
        Me.LabelX3.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        resources.ApplyResources(Me.LabelX3, "LabelX3")
        Me.LabelX3.ForeColor = System.Drawing.Color.Black
        Me.LabelX3.Name = "LabelX3"
        '
        'ButtonXAdd
        '
        Me.ButtonXAdd.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonXAdd.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueWithBackground
        resources.ApplyResources(Me.ButtonXAdd, "ButtonXAdd")
        Me.ButtonXAdd.Name = "ButtonXAdd"
        '
        'UserControlRemote1
        '
        resources.ApplyResources(Me.UserControlRemote1, "UserControlRemote1")
        Me.UserControlRemote1.Name = "UserControlRemote1"
        '
        'WizardPageSQL
        '
        resources.ApplyResources(Me.WizardPageSQL, "WizardPageSQL")
        Me.WizardPageSQL.AntiAlias = False
        Me.WizardPageSQL.BackColor = System.Drawing.Color.Transparent
        Me.WizardPageSQL.Controls.Add(Me.ButtonAddServer)
        Me.WizardPageSQL.Controls.Add(Me.UserControlSQLExplorerSetup1)
        Me.WizardPageSQL.Controls.Add(Me.LabelX10)
        Me.WizardPageSQL.Name = "WizardPageSQL"
        Me.WizardPageSQL.Style.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.WizardPageSQL.StyleMouseDown.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.WizardPageSQL.StyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'ButtonAddServer
        '
        Me.ButtonAddServer.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonAddServer.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueWithBackground
        resources.ApplyResources(Me.ButtonAddServer, "ButtonAddServer")
        Me.ButtonAddServer.Name = "ButtonAddServer"
        Me.ButtonAddServer.Style = DevComponents.DotNetBar.eDotNetBarStyle.OfficeXP
        '
        'UserControlSQLExplorerSetup1
        '
        resources.ApplyResources(Me.UserControlSQLExplorerSetup1, "UserControlSQLExplorerSetup1")
        Me.UserControlSQLExplorerSetup1.Name = "UserControlSQLExplorerSetup1"
        Me.UserControlSQLExplorerSetup1.xmlfilename = Nothing
        '
        'LabelX10
        '
        '
        '
        '
        Me.LabelX10.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        resources.ApplyResources(Me.LabelX10, "LabelX10")
        Me.LabelX10.ForeColor = System.Drawing.Color.Black
        Me.LabelX10.Name = "LabelX10"
        Me.LabelX10.TextLineAlignment = System.Drawing.StringAlignment.Near
        '
        'WizardPageEmail
        '
        resources.ApplyResources(Me.WizardPageEmail, "WizardPageEmail")
        Me.WizardPageEmail.AntiAlias = False
        Me.WizardPageEmail.BackColor = System.Drawing.Color.Transparent
        Me.WizardPageEmail.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.OfficeXP
        Me.WizardPageEmail.Controls.Add(Me.LabelX1)
        Me.WizardPageEmail.Controls.Add(Me.ControlSMTPEmailConfig1)
        Me.WizardPageEmail.Name = "WizardPageEmail"
        Me.WizardPageEmail.Style.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.WizardPageEmail.StyleMouseDown.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.WizardPageEmail.StyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'LabelX1
        '
        '
        '
        '
        Me.LabelX1.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        resources.ApplyResources(Me.LabelX1, "LabelX1")
        Me.LabelX1.ForeColor = System.Drawing.Color.Black
        Me.LabelX1.Name = "LabelX1"
        '
        'ControlSMTPEmailConfig1
        '
        Me.ControlSMTPEmailConfig1.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.ControlSMTPEmailConfig1, "ControlSMTPEmailConfig1")
        Me.ControlSMTPEmailConfig1.Name = "ControlSMTPEmailConfig1"
        '
        'WizardPageWarning
        '
        resources.ApplyResources(Me.WizardPageWarning, "WizardPageWarning")
        Me.WizardPageWarning.BackColor = System.Drawing.Color.Transparent
        Me.WizardPageWarning.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.OfficeXP
        Me.WizardPageWarning.Controls.Add(Me.LabelX6)
        Me.WizardPageWarning.Controls.Add(Me.CheckBox3)
        Me.WizardPageWarning.Controls.Add(Me.PictureBox1)
        Me.WizardPageWarning.Name = "WizardPageWarning"
        Me.WizardPageWarning.Style.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.WizardPageWarning.StyleMouseDown.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.WizardPageWarning.StyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'LabelX6
        '
        '
        '
        '
        Me.LabelX6.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        resources.ApplyResources(Me.LabelX6, "LabelX6")
        Me.LabelX6.ForeColor = System.Drawing.Color.Black
        Me.LabelX6.Name = "LabelX6"
        '
        'CheckBox3
        '
        resources.ApplyResources(Me.CheckBox3, "CheckBox3")
        Me.CheckBox3.Name = "CheckBox3"
        Me.CheckBox3.UseVisualStyleBackColor = True
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = My.Resources.Resources.warning
        resources.ApplyResources(Me.PictureBox1, "PictureBox1")
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.TabStop = False
        '
        'WizardPageFinish
        '
        resources.ApplyResources(Me.WizardPageFinish, "WizardPageFinish")
        Me.WizardPageFinish.AntiAlias = False
        Me.WizardPageFinish.BackColor = System.Drawing.Color.Transparent
        Me.WizardPageFinish.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.OfficeXP
        Me.WizardPageFinish.Controls.Add(Me.Label5)
        Me.WizardPageFinish.Controls.Add(Me.SummaryItem3)
        Me.WizardPageFinish.Controls.Add(Me.Label4)
        Me.WizardPageFinish.Controls.Add(Me.SummaryItem2)
        Me.WizardPageFinish.Controls.Add(Me.SummaryItem1)
        Me.WizardPageFinish.Controls.Add(Me.Label9)
        Me.WizardPageFinish.Controls.Add(Me.Label8)
        Me.WizardPageFinish.InteriorPage = False
        Me.WizardPageFinish.Name = "WizardPageFinish"
        Me.WizardPageFinish.Style.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.WizardPageFinish.StyleMouseDown.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.WizardPageFinish.StyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'Label5
        '
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.BackColor = System.Drawing.Color.Transparent
        Me.Label5.ForeColor = System.Drawing.Color.Black
        Me.Label5.Name = "Label5"
        '
        'SummaryItem3
        '
        resources.ApplyResources(Me.SummaryItem3, "SummaryItem3")
        Me.SummaryItem3.BackColor = System.Drawing.Color.Transparent
        Me.SummaryItem3.ForeColor = System.Drawing.Color.Black
        Me.SummaryItem3.Name = "SummaryItem3"
        '
        'Label4
        '
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.ForeColor = System.Drawing.Color.Black
        Me.Label4.Name = "Label4"
        '
        'SummaryItem2
        '
        resources.ApplyResources(Me.SummaryItem2, "SummaryItem2")
        Me.SummaryItem2.BackColor = System.Drawing.Color.Transparent
        Me.SummaryItem2.ForeColor = System.Drawing.Color.Black
        Me.SummaryItem2.Name = "SummaryItem2"
        '
        'SummaryItem1
        '
        resources.ApplyResources(Me.SummaryItem1, "SummaryItem1")
        Me.SummaryItem1.BackColor = System.Drawing.Color.Transparent
        Me.SummaryItem1.ForeColor = System.Drawing.Color.Black
        Me.SummaryItem1.Name = "SummaryItem1"
        '
        'Label9
        '
        Me.Label9.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.Label9, "Label9")
        Me.Label9.ForeColor = System.Drawing.Color.Black
        Me.Label9.Name = "Label9"
        '
        'Label8
        '
        Me.Label8.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.Label8, "Label8")
        Me.Label8.Name = "Label8"
        '
        'WizardForm
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.Controls.Add(Me.Wizard1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "WizardForm"
        Me.ShowInTaskbar = False
        Me.Wizard1.ResumeLayout(False)
        Me.WizardPageStart.ResumeLayout(False)
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.WizardPageExecutionPolicy.ResumeLayout(False)
        Me.WizardPageExecutionPolicy.PerformLayout()
        Me.WizardPageRemote.ResumeLayout(False)
        Me.WizardPageRemote.PerformLayout()
        Me.WizardPageSQL.ResumeLayout(False)
        Me.WizardPageEmail.ResumeLayout(False)
        Me.WizardPageWarning.ResumeLayout(False)
        Me.WizardPageWarning.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.WizardPageFinish.ResumeLayout(False)
        Me.WizardPageFinish.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Wizard1 As DevComponents.DotNetBar.Wizard
    Friend WithEvents WizardPageStart As DevComponents.DotNetBar.WizardPage
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents WizardPageExecutionPolicy As DevComponents.DotNetBar.WizardPage
    Friend WithEvents WizardPageFinish As DevComponents.DotNetBar.WizardPage
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents WizardPageRemote As DevComponents.DotNetBar.WizardPage
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents LabelX2 As DevComponents.DotNetBar.LabelX
    Friend WithEvents RadioButton5 As System.Windows.Forms.RadioButton
    Friend WithEvents lblUnrestricted As DevComponents.DotNetBar.LabelX
    Friend WithEvents lblRemoteSigned As DevComponents.DotNetBar.LabelX
    Friend WithEvents lblAllSigned As DevComponents.DotNetBar.LabelX
    Friend WithEvents lblRestricted As DevComponents.DotNetBar.LabelX
    Friend WithEvents RadioButton4 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton3 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents LabelX4 As DevComponents.DotNetBar.LabelX
    Friend WithEvents UserControlRemote1 As UserControlRemote
    Friend WithEvents LabelX3 As DevComponents.DotNetBar.LabelX
    Friend WithEvents ButtonXAdd As DevComponents.DotNetBar.ButtonX
    Friend WithEvents WizardPageWarning As DevComponents.DotNetBar.WizardPage
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents LabelCurrentPolicy As System.Windows.Forms.Label
    Friend WithEvents SummaryItem2 As System.Windows.Forms.Label
    Friend WithEvents SummaryItem1 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox2 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox3 As System.Windows.Forms.CheckBox
    Friend WithEvents LabelX6 As DevComponents.DotNetBar.LabelX
    Friend WithEvents WizardPageEmail As DevComponents.DotNetBar.WizardPage
    Friend WithEvents ControlSMTPEmailConfig1 As controlSMTPEmailConfig
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents LabelX7 As DevComponents.DotNetBar.LabelX
    Friend WithEvents LabelX5 As DevComponents.DotNetBar.LabelX
    Friend WithEvents LabelX9 As DevComponents.DotNetBar.LabelX
    Friend WithEvents LabelX8 As DevComponents.DotNetBar.LabelX
    Friend WithEvents LabelX1 As DevComponents.DotNetBar.LabelX
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents LinkLabel3 As System.Windows.Forms.LinkLabel
    Friend WithEvents WizardPageSQL As DevComponents.DotNetBar.WizardPage
    Friend WithEvents LabelX10 As DevComponents.DotNetBar.LabelX
    Friend WithEvents ButtonAddServer As DevComponents.DotNetBar.ButtonX
    Friend WithEvents UserControlSQLExplorerSetup1 As UserControlSQLExplorerSetup
    Friend WithEvents SummaryItem3 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
End Class
