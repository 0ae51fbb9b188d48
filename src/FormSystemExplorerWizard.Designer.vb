<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormSystemExplorerWizard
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormSystemExplorerWizard))
        Me.Wizard1 = New DevComponents.DotNetBar.Wizard()
        Me.WizardPageProcessDescription = New DevComponents.DotNetBar.WizardPage()
        Me.ButtonXImage = New DevComponents.DotNetBar.ButtonX()
        Me.PictureBoxSelectImage = New System.Windows.Forms.PictureBox()
        Me.PictureBoxDefault = New System.Windows.Forms.PictureBox()
        Me.RadioButtonCustom = New System.Windows.Forms.RadioButton()
        Me.RadioButtonDefault = New System.Windows.Forms.RadioButton()
        Me.PictureBoxFolderImage = New System.Windows.Forms.PictureBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TextBoxNodeDescription = New System.Windows.Forms.TextBox()
        Me.TextBoxNodeName = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.LabelX8 = New DevComponents.DotNetBar.LabelX()
        Me.CheckBox1 = New System.Windows.Forms.CheckBox()
        Me.WizardPageProcessSetup = New DevComponents.DotNetBar.WizardPage()
        Me.chkUseProperty = New System.Windows.Forms.CheckBox()
        Me.LabelX6 = New DevComponents.DotNetBar.LabelX()
        Me.TextBoxProcessScript = New System.Windows.Forms.TextBox()
        Me.TextBoxProcessProperty = New System.Windows.Forms.TextBox()
        Me.lblProcessScript = New System.Windows.Forms.Label()
        Me.CheckBox2 = New System.Windows.Forms.CheckBox()
        Me.LabelX3 = New DevComponents.DotNetBar.LabelX()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.Wizard1.SuspendLayout()
        Me.WizardPageProcessDescription.SuspendLayout()
        CType(Me.PictureBoxSelectImage, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBoxDefault, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBoxFolderImage, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.WizardPageProcessSetup.SuspendLayout()
        Me.SuspendLayout()
        '
        'Wizard1
        '
        Me.Wizard1.BackColor = System.Drawing.Color.FromArgb(CType(CType(205, Byte), Integer), CType(CType(229, Byte), Integer), CType(CType(253, Byte), Integer))
        Me.Wizard1.BackgroundImage = CType(resources.GetObject("Wizard1.BackgroundImage"), System.Drawing.Image)
        Me.Wizard1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.Wizard1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Wizard1.ButtonStyle = DevComponents.DotNetBar.eWizardStyle.Office2007
        Me.Wizard1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Wizard1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Wizard1.FinishButtonTabIndex = 3
        Me.Wizard1.FooterStyle.BackColor = System.Drawing.Color.Transparent
        Me.Wizard1.FooterStyle.Class = My.Resources.Messages.txtTrial4
        Me.Wizard1.FooterStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.Wizard1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(15, Byte), Integer), CType(CType(57, Byte), Integer), CType(CType(129, Byte), Integer))
        Me.Wizard1.HeaderCaptionFont = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Wizard1.HeaderDescriptionIndent = 40
        Me.Wizard1.HeaderDescriptionVisible = False
        Me.Wizard1.HeaderHeight = 45
        Me.Wizard1.HeaderImage = My.Resources.Resources.WizardIcon
        Me.Wizard1.HeaderImageVisible = False
        Me.Wizard1.HeaderStyle.BackColor = System.Drawing.Color.Transparent
        Me.Wizard1.HeaderStyle.BackColorGradientAngle = 90
        Me.Wizard1.HeaderStyle.BorderBottom = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.Wizard1.HeaderStyle.BorderBottomColor = System.Drawing.Color.FromArgb(CType(CType(121, Byte), Integer), CType(CType(157, Byte), Integer), CType(CType(182, Byte), Integer))
        Me.Wizard1.HeaderStyle.BorderBottomWidth = 1
        Me.Wizard1.HeaderStyle.BorderColor = System.Drawing.SystemColors.Control
        Me.Wizard1.HeaderStyle.BorderLeftWidth = 1
        Me.Wizard1.HeaderStyle.BorderRightWidth = 1
        Me.Wizard1.HeaderStyle.BorderTopWidth = 1
        Me.Wizard1.HeaderStyle.Class = My.Resources.Messages.txtTrial4
        Me.Wizard1.HeaderStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.Wizard1.HeaderStyle.TextAlignment = DevComponents.DotNetBar.eStyleTextAlignment.Center
        Me.Wizard1.HeaderStyle.TextColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.Wizard1.HelpButtonVisible = False
        Me.Wizard1.LicenseKey = "YOUR-DOTNETBAR-LICENSE-KEY"
        Me.Wizard1.Location = New System.Drawing.Point(0, 0)
        Me.Wizard1.Name = "Wizard1"
        Me.Wizard1.Size = New System.Drawing.Size(544, 420)
        Me.Wizard1.TabIndex = 1001
        Me.Wizard1.WizardPages.AddRange(New DevComponents.DotNetBar.WizardPage() {Me.WizardPageProcessDescription, Me.WizardPageProcessSetup})
        '
        'WizardPageProcessDescription
        '
        Me.WizardPageProcessDescription.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.WizardPageProcessDescription.AntiAlias = False
        Me.WizardPageProcessDescription.BackColor = System.Drawing.Color.Transparent
        Me.WizardPageProcessDescription.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.WizardPageProcessDescription.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.WizardPageProcessDescription.Controls.Add(Me.ButtonXImage)
        Me.WizardPageProcessDescription.Controls.Add(Me.PictureBoxSelectImage)
        Me.WizardPageProcessDescription.Controls.Add(Me.PictureBoxDefault)
        Me.WizardPageProcessDescription.Controls.Add(Me.RadioButtonCustom)
        Me.WizardPageProcessDescription.Controls.Add(Me.RadioButtonDefault)
        Me.WizardPageProcessDescription.Controls.Add(Me.PictureBoxFolderImage)
        Me.WizardPageProcessDescription.Controls.Add(Me.Label1)
        Me.WizardPageProcessDescription.Controls.Add(Me.TextBoxNodeDescription)
        Me.WizardPageProcessDescription.Controls.Add(Me.TextBoxNodeName)
        Me.WizardPageProcessDescription.Controls.Add(Me.Label5)
        Me.WizardPageProcessDescription.Controls.Add(Me.Label2)
        Me.WizardPageProcessDescription.Controls.Add(Me.LabelX8)
        Me.WizardPageProcessDescription.Controls.Add(Me.CheckBox1)
        Me.WizardPageProcessDescription.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.WizardPageProcessDescription.InteriorPage = False
        Me.WizardPageProcessDescription.Location = New System.Drawing.Point(0, 0)
        Me.WizardPageProcessDescription.Name = "WizardPageProcessDescription"
        Me.WizardPageProcessDescription.PageDescription = "Execution Policy determines what scripts will be allowed to run on your computer"
        Me.WizardPageProcessDescription.PageTitle = "Folder Information"
        Me.WizardPageProcessDescription.Size = New System.Drawing.Size(542, 372)
        Me.WizardPageProcessDescription.Style.Class = My.Resources.Messages.txtTrial4
        Me.WizardPageProcessDescription.Style.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.WizardPageProcessDescription.StyleMouseDown.Class = My.Resources.Messages.txtTrial4
        Me.WizardPageProcessDescription.StyleMouseDown.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.WizardPageProcessDescription.StyleMouseOver.Class = My.Resources.Messages.txtTrial4
        Me.WizardPageProcessDescription.StyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.WizardPageProcessDescription.TabIndex = 8
        Me.WizardPageProcessDescription.TabStop = True
        '
        'ButtonXImage
        '
        Me.ButtonXImage.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonXImage.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.ButtonXImage.Location = New System.Drawing.Point(167, 340)
        Me.ButtonXImage.Name = "ButtonXImage"
        Me.ButtonXImage.Size = New System.Drawing.Size(59, 20)
        Me.ButtonXImage.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.ButtonXImage.TabIndex = 51
        Me.ButtonXImage.Text = "Select ..."
        '
        'PictureBoxSelectImage
        '
        Me.PictureBoxSelectImage.Image = My.Resources.Resources.gear
        Me.PictureBoxSelectImage.Location = New System.Drawing.Point(505, 332)
        Me.PictureBoxSelectImage.Name = "PictureBoxSelectImage"
        Me.PictureBoxSelectImage.Size = New System.Drawing.Size(32, 32)
        Me.PictureBoxSelectImage.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.PictureBoxSelectImage.TabIndex = 50
        Me.PictureBoxSelectImage.TabStop = False
        Me.PictureBoxSelectImage.Visible = False
        '
        'PictureBoxDefault
        '
        Me.PictureBoxDefault.Image = My.Resources.Resources.gear
        Me.PictureBoxDefault.Location = New System.Drawing.Point(505, 298)
        Me.PictureBoxDefault.Name = "PictureBoxDefault"
        Me.PictureBoxDefault.Size = New System.Drawing.Size(32, 32)
        Me.PictureBoxDefault.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.PictureBoxDefault.TabIndex = 49
        Me.PictureBoxDefault.TabStop = False
        Me.PictureBoxDefault.Visible = False
        '
        'RadioButtonCustom
        '
        Me.RadioButtonCustom.AutoSize = True
        Me.RadioButtonCustom.Location = New System.Drawing.Point(101, 343)
        Me.RadioButtonCustom.Name = "RadioButtonCustom"
        Me.RadioButtonCustom.Size = New System.Drawing.Size(60, 17)
        Me.RadioButtonCustom.TabIndex = 48
        Me.RadioButtonCustom.Text = "Custom"
        Me.RadioButtonCustom.UseVisualStyleBackColor = True
        '
        'RadioButtonDefault
        '
        Me.RadioButtonDefault.AutoSize = True
        Me.RadioButtonDefault.Location = New System.Drawing.Point(101, 320)
        Me.RadioButtonDefault.Name = "RadioButtonDefault"
        Me.RadioButtonDefault.Size = New System.Drawing.Size(59, 17)
        Me.RadioButtonDefault.TabIndex = 47
        Me.RadioButtonDefault.TabStop = True
        Me.RadioButtonDefault.Text = "Default"
        Me.RadioButtonDefault.UseVisualStyleBackColor = True
        '
        'PictureBoxFolderImage
        '
        Me.PictureBoxFolderImage.Image = My.Resources.Resources.gear
        Me.PictureBoxFolderImage.Location = New System.Drawing.Point(36, 317)
        Me.PictureBoxFolderImage.Name = "PictureBoxFolderImage"
        Me.PictureBoxFolderImage.Size = New System.Drawing.Size(48, 50)
        Me.PictureBoxFolderImage.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.PictureBoxFolderImage.TabIndex = 45
        Me.PictureBoxFolderImage.TabStop = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(33, 301)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(73, 13)
        Me.Label1.TabIndex = 43
        Me.Label1.Text = "Folder image :"
        '
        'TextBoxNodeDescription
        '
        Me.TextBoxNodeDescription.Location = New System.Drawing.Point(36, 121)
        Me.TextBoxNodeDescription.Multiline = True
        Me.TextBoxNodeDescription.Name = "TextBoxNodeDescription"
        Me.TextBoxNodeDescription.Size = New System.Drawing.Size(458, 168)
        Me.TextBoxNodeDescription.TabIndex = 41
        '
        'TextBoxNodeName
        '
        Me.TextBoxNodeName.Location = New System.Drawing.Point(36, 66)
        Me.TextBoxNodeName.Name = "TextBoxNodeName"
        Me.TextBoxNodeName.Size = New System.Drawing.Size(458, 20)
        Me.TextBoxNodeName.TabIndex = 40
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(33, 105)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(96, 13)
        Me.Label5.TabIndex = 39
        Me.Label5.Text = "Folder description :"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(33, 50)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(71, 13)
        Me.Label2.TabIndex = 37
        Me.Label2.Text = "Folder name :"
        '
        'LabelX8
        '
        '
        '
        '
        Me.LabelX8.BackgroundStyle.Class = My.Resources.Messages.txtTrial4
        Me.LabelX8.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LabelX8.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!)
        Me.LabelX8.ForeColor = System.Drawing.Color.Black
        Me.LabelX8.Location = New System.Drawing.Point(15, 0)
        Me.LabelX8.Name = "LabelX8"
        Me.LabelX8.Size = New System.Drawing.Size(509, 27)
        Me.LabelX8.TabIndex = 33
        Me.LabelX8.Text = "Enter folder name and description."
        '
        'CheckBox1
        '
        Me.CheckBox1.AutoSize = True
        Me.CheckBox1.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.CheckBox1.Location = New System.Drawing.Point(15, 380)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(267, 17)
        Me.CheckBox1.TabIndex = 32
        Me.CheckBox1.Text = "Notify me if the Execution Policy is set to Restricted"
        Me.CheckBox1.UseVisualStyleBackColor = True
        '
        'WizardPageProcessSetup
        '
        Me.WizardPageProcessSetup.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.WizardPageProcessSetup.AntiAlias = False
        Me.WizardPageProcessSetup.BackColor = System.Drawing.Color.Transparent
        Me.WizardPageProcessSetup.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.WizardPageProcessSetup.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.WizardPageProcessSetup.Controls.Add(Me.chkUseProperty)
        Me.WizardPageProcessSetup.Controls.Add(Me.LabelX6)
        Me.WizardPageProcessSetup.Controls.Add(Me.TextBoxProcessScript)
        Me.WizardPageProcessSetup.Controls.Add(Me.TextBoxProcessProperty)
        Me.WizardPageProcessSetup.Controls.Add(Me.lblProcessScript)
        Me.WizardPageProcessSetup.Controls.Add(Me.CheckBox2)
        Me.WizardPageProcessSetup.Controls.Add(Me.LabelX3)
        Me.WizardPageProcessSetup.InteriorPage = False
        Me.WizardPageProcessSetup.Location = New System.Drawing.Point(0, 0)
        Me.WizardPageProcessSetup.Name = "WizardPageProcessSetup"
        Me.WizardPageProcessSetup.PageTitle = "Folder Processing Setup"
        Me.WizardPageProcessSetup.Size = New System.Drawing.Size(542, 372)
        Me.WizardPageProcessSetup.Style.Class = My.Resources.Messages.txtTrial4
        Me.WizardPageProcessSetup.Style.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.WizardPageProcessSetup.StyleMouseDown.Class = My.Resources.Messages.txtTrial4
        Me.WizardPageProcessSetup.StyleMouseDown.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.WizardPageProcessSetup.StyleMouseOver.Class = My.Resources.Messages.txtTrial4
        Me.WizardPageProcessSetup.StyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.WizardPageProcessSetup.TabIndex = 13
        '
        'chkUseProperty
        '
        Me.chkUseProperty.AutoSize = True
        Me.chkUseProperty.Location = New System.Drawing.Point(52, 315)
        Me.chkUseProperty.Name = "chkUseProperty"
        Me.chkUseProperty.Size = New System.Drawing.Size(108, 17)
        Me.chkUseProperty.TabIndex = 50
        Me.chkUseProperty.Text = "Use this property:"
        Me.chkUseProperty.UseVisualStyleBackColor = True
        '
        'LabelX6
        '
        '
        '
        '
        Me.LabelX6.BackgroundStyle.Class = My.Resources.Messages.txtTrial4
        Me.LabelX6.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LabelX6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelX6.ForeColor = System.Drawing.SystemColors.ControlDarkDark
        Me.LabelX6.Location = New System.Drawing.Point(33, 250)
        Me.LabelX6.Name = "LabelX6"
        Me.LabelX6.Size = New System.Drawing.Size(461, 59)
        Me.LabelX6.TabIndex = 49
        Me.LabelX6.Text = resources.GetString("LabelX6.Text")
        Me.LabelX6.TextLineAlignment = System.Drawing.StringAlignment.Near
        '
        'TextBoxProcessScript
        '
        Me.TextBoxProcessScript.Location = New System.Drawing.Point(33, 48)
        Me.TextBoxProcessScript.Multiline = True
        Me.TextBoxProcessScript.Name = "TextBoxProcessScript"
        Me.TextBoxProcessScript.Size = New System.Drawing.Size(461, 196)
        Me.TextBoxProcessScript.TabIndex = 45
        '
        'TextBoxProcessProperty
        '
        Me.TextBoxProcessProperty.Enabled = False
        Me.TextBoxProcessProperty.Location = New System.Drawing.Point(71, 338)
        Me.TextBoxProcessProperty.Name = "TextBoxProcessProperty"
        Me.TextBoxProcessProperty.Size = New System.Drawing.Size(423, 20)
        Me.TextBoxProcessProperty.TabIndex = 44
        '
        'lblProcessScript
        '
        Me.lblProcessScript.AutoSize = True
        Me.lblProcessScript.Location = New System.Drawing.Point(30, 32)
        Me.lblProcessScript.Name = "lblProcessScript"
        Me.lblProcessScript.Size = New System.Drawing.Size(37, 13)
        Me.lblProcessScript.TabIndex = 43
        Me.lblProcessScript.Text = "Script:"
        '
        'CheckBox2
        '
        Me.CheckBox2.AutoSize = True
        Me.CheckBox2.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.CheckBox2.Location = New System.Drawing.Point(16, 380)
        Me.CheckBox2.Name = "CheckBox2"
        Me.CheckBox2.Size = New System.Drawing.Size(256, 17)
        Me.CheckBox2.TabIndex = 35
        Me.CheckBox2.Text = "Notify me if there are no Remoting Configurations"
        Me.CheckBox2.UseVisualStyleBackColor = True
        '
        'LabelX3
        '
        '
        '
        '
        Me.LabelX3.BackgroundStyle.Class = My.Resources.Messages.txtTrial4
        Me.LabelX3.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LabelX3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!)
        Me.LabelX3.ForeColor = System.Drawing.Color.Black
        Me.LabelX3.Location = New System.Drawing.Point(16, 3)
        Me.LabelX3.Name = "LabelX3"
        Me.LabelX3.Size = New System.Drawing.Size(508, 26)
        Me.LabelX3.TabIndex = 33
        Me.LabelX3.Text = "Specify a script that will be used to populate the specified folder."
        Me.LabelX3.TextLineAlignment = System.Drawing.StringAlignment.Near
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'FormSystemExplorerWizard
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(544, 420)
        Me.Controls.Add(Me.Wizard1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormSystemExplorerWizard"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "System Explorer Folder Configuration Wizard"
        Me.Wizard1.ResumeLayout(False)
        Me.WizardPageProcessDescription.ResumeLayout(False)
        Me.WizardPageProcessDescription.PerformLayout()
        CType(Me.PictureBoxSelectImage, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBoxDefault, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBoxFolderImage, System.ComponentModel.ISupportInitialize).EndInit()
        Me.WizardPageProcessSetup.ResumeLayout(False)
        Me.WizardPageProcessSetup.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Wizard1 As DevComponents.DotNetBar.Wizard
    Friend WithEvents WizardPageProcessDescription As DevComponents.DotNetBar.WizardPage
    Friend WithEvents LabelX8 As DevComponents.DotNetBar.LabelX
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents WizardPageProcessSetup As DevComponents.DotNetBar.WizardPage
    Friend WithEvents CheckBox2 As System.Windows.Forms.CheckBox
    Friend WithEvents LabelX3 As DevComponents.DotNetBar.LabelX
    Friend WithEvents TextBoxNodeDescription As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxNodeName As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents TextBoxProcessScript As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxProcessProperty As System.Windows.Forms.TextBox
    Friend WithEvents lblProcessScript As System.Windows.Forms.Label
    Friend WithEvents LabelX6 As DevComponents.DotNetBar.LabelX
    Friend WithEvents chkUseProperty As System.Windows.Forms.CheckBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents PictureBoxFolderImage As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBoxSelectImage As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBoxDefault As System.Windows.Forms.PictureBox
    Friend WithEvents RadioButtonCustom As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonDefault As System.Windows.Forms.RadioButton
    Friend WithEvents ButtonXImage As DevComponents.DotNetBar.ButtonX
End Class
