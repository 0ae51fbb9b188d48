<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgDownloadPanels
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgDownloadPanels))
        Me.ListView1 = New System.Windows.Forms.ListView()
        Me.colName = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.colAuthor = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.colVersion = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.colModified = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.colCreated = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.LabelDescription = New System.Windows.Forms.Label()
        Me.LabelName = New System.Windows.Forms.Label()
        Me.Wizard2 = New DevComponents.DotNetBar.Wizard()
        Me.WizardPage3 = New DevComponents.DotNetBar.WizardPage()
        Me.LabelX2 = New DevComponents.DotNetBar.LabelX()
        Me.LabelX1 = New DevComponents.DotNetBar.LabelX()
        Me.LabelX8 = New DevComponents.DotNetBar.LabelX()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.WizardPage4 = New DevComponents.DotNetBar.WizardPage()
        Me.lblLabelVersion = New System.Windows.Forms.Label()
        Me.LabelModified = New System.Windows.Forms.Label()
        Me.LabelCreated = New System.Windows.Forms.Label()
        Me.picSolutionSet = New System.Windows.Forms.PictureBox()
        Me.lblLabelCreated = New System.Windows.Forms.Label()
        Me.lblLabelModified = New System.Windows.Forms.Label()
        Me.LabelVersion = New System.Windows.Forms.Label()
        Me.Wizard2.SuspendLayout()
        Me.WizardPage3.SuspendLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.WizardPage4.SuspendLayout()
        CType(Me.picSolutionSet, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ListView1
        '
        Me.ListView1.Activation = System.Windows.Forms.ItemActivation.OneClick
        Me.ListView1.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colName, Me.colAuthor, Me.colVersion, Me.colModified, Me.colCreated})
        Me.ListView1.Enabled = False
        Me.ListView1.FullRowSelect = True
        Me.ListView1.HideSelection = False
        Me.ListView1.Location = New System.Drawing.Point(8, 0)
        Me.ListView1.Name = "ListView1"
        Me.ListView1.Size = New System.Drawing.Size(517, 198)
        Me.ListView1.StateImageList = Me.ImageList1
        Me.ListView1.TabIndex = 3
        Me.ListView1.UseCompatibleStateImageBehavior = False
        Me.ListView1.View = System.Windows.Forms.View.Details
        '
        'colName
        '
        Me.colName.Text = "Name"
        Me.colName.Width = 100
        '
        'colAuthor
        '
        Me.colAuthor.Text = "Author"
        Me.colAuthor.Width = 100
        '
        'colVersion
        '
        Me.colVersion.Text = "Version"
        Me.colVersion.Width = 100
        '
        'colModified
        '
        Me.colModified.Text = "Modified"
        Me.colModified.Width = 100
        '
        'colCreated
        '
        Me.colCreated.Text = "Created"
        Me.colCreated.Width = 100
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "package.png")
        '
        'LabelDescription
        '
        Me.LabelDescription.Location = New System.Drawing.Point(87, 244)
        Me.LabelDescription.Name = "LabelDescription"
        Me.LabelDescription.Size = New System.Drawing.Size(438, 55)
        Me.LabelDescription.TabIndex = 2
        Me.LabelDescription.Text = "Description"
        '
        'LabelName
        '
        Me.LabelName.Location = New System.Drawing.Point(87, 204)
        Me.LabelName.Name = "LabelName"
        Me.LabelName.Size = New System.Drawing.Size(225, 20)
        Me.LabelName.TabIndex = 0
        Me.LabelName.Text = "Name"
        '
        'Wizard2
        '
        Me.Wizard2.BackColor = System.Drawing.Color.FromArgb(CType(CType(205, Byte), Integer), CType(CType(229, Byte), Integer), CType(CType(253, Byte), Integer))
        Me.Wizard2.BackgroundImage = CType(resources.GetObject("Wizard2.BackgroundImage"), System.Drawing.Image)
        Me.Wizard2.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.Wizard2.ButtonStyle = DevComponents.DotNetBar.eWizardStyle.Office2007
        Me.Wizard2.CancelButtonText = "Cancel"
        Me.Wizard2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Wizard2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Wizard2.FinishButtonTabIndex = 3
        Me.Wizard2.FooterStyle.BackColor = System.Drawing.Color.Transparent
        Me.Wizard2.FooterStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.Wizard2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(15, Byte), Integer), CType(CType(57, Byte), Integer), CType(CType(129, Byte), Integer))
        Me.Wizard2.HeaderCaptionFont = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Wizard2.HeaderDescriptionFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Wizard2.HeaderDescriptionIndent = 16
        Me.Wizard2.HeaderDescriptionVisible = False
        Me.Wizard2.HeaderHeight = 45
        Me.Wizard2.HeaderImageVisible = False
        Me.Wizard2.HeaderStyle.BackColor = System.Drawing.Color.Transparent
        Me.Wizard2.HeaderStyle.BackColorGradientAngle = 90
        Me.Wizard2.HeaderStyle.BorderBottom = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.Wizard2.HeaderStyle.BorderBottomColor = System.Drawing.Color.FromArgb(CType(CType(121, Byte), Integer), CType(CType(157, Byte), Integer), CType(CType(182, Byte), Integer))
        Me.Wizard2.HeaderStyle.BorderBottomWidth = 1
        Me.Wizard2.HeaderStyle.BorderColor = System.Drawing.SystemColors.Control
        Me.Wizard2.HeaderStyle.BorderLeftWidth = 1
        Me.Wizard2.HeaderStyle.BorderRightWidth = 1
        Me.Wizard2.HeaderStyle.BorderTopWidth = 1
        Me.Wizard2.HeaderStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.Wizard2.HeaderStyle.TextAlignment = DevComponents.DotNetBar.eStyleTextAlignment.Center
        Me.Wizard2.HeaderStyle.TextColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.Wizard2.HelpButtonVisible = False
        Me.Wizard2.LicenseKey = "YOUR-DOTNETBAR-LICENSE-KEY"
        Me.Wizard2.Location = New System.Drawing.Point(0, 0)
        Me.Wizard2.Name = "Wizard2"
        Me.Wizard2.Size = New System.Drawing.Size(553, 431)
        Me.Wizard2.TabIndex = 6
        Me.Wizard2.WizardPages.AddRange(New DevComponents.DotNetBar.WizardPage() {Me.WizardPage3, Me.WizardPage4})
        '
        'WizardPage3
        '
        Me.WizardPage3.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.WizardPage3.BackColor = System.Drawing.Color.Transparent
        Me.WizardPage3.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.WizardPage3.Controls.Add(Me.LabelX2)
        Me.WizardPage3.Controls.Add(Me.LabelX1)
        Me.WizardPage3.Controls.Add(Me.LabelX8)
        Me.WizardPage3.Controls.Add(Me.PictureBox2)
        Me.WizardPage3.Controls.Add(Me.Label2)
        Me.WizardPage3.InteriorPage = False
        Me.WizardPage3.Location = New System.Drawing.Point(0, 0)
        Me.WizardPage3.Name = "WizardPage3"
        Me.WizardPage3.Size = New System.Drawing.Size(553, 385)
        Me.WizardPage3.Style.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.WizardPage3.StyleMouseDown.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.WizardPage3.StyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.WizardPage3.TabIndex = 7
        '
        'LabelX2
        '
        '
        '
        '
        Me.LabelX2.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LabelX2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!)
        Me.LabelX2.ForeColor = System.Drawing.Color.Black
        Me.LabelX2.Location = New System.Drawing.Point(203, 179)
        Me.LabelX2.Name = "LabelX2"
        Me.LabelX2.Size = New System.Drawing.Size(327, 63)
        Me.LabelX2.TabIndex = 36
        Me.LabelX2.Text = "<p>- Review available Solution Sets</p>" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "<p>- Download one or more Solution Sets</p>"
        '
        'LabelX1
        '
        '
        '
        '
        Me.LabelX1.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LabelX1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!)
        Me.LabelX1.ForeColor = System.Drawing.Color.Black
        Me.LabelX1.Location = New System.Drawing.Point(182, 361)
        Me.LabelX1.Name = "LabelX1"
        Me.LabelX1.Size = New System.Drawing.Size(348, 24)
        Me.LabelX1.TabIndex = 35
        Me.LabelX1.Text = "Click <b>Next</b> to continue."
        '
        'LabelX8
        '
        '
        '
        '
        Me.LabelX8.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LabelX8.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!)
        Me.LabelX8.ForeColor = System.Drawing.Color.Black
        Me.LabelX8.Location = New System.Drawing.Point(182, 75)
        Me.LabelX8.Name = "LabelX8"
        Me.LabelX8.Size = New System.Drawing.Size(348, 98)
        Me.LabelX8.TabIndex = 34
        Me.LabelX8.Text = "<p>This wizard will help guide you through the process of downloading additional " & _
            "QuickClick Solution Sets into your QuickClick Library.</p>" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "<p>Using this wizard, you" & _
            " will be able to:</p>"
        '
        'PictureBox2
        '
        Me.PictureBox2.Image = My.Resources.Resources.license_banner
        Me.PictureBox2.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.PictureBox2.Location = New System.Drawing.Point(12, 75)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(164, 310)
        Me.PictureBox2.TabIndex = 30
        Me.PictureBox2.TabStop = False
        '
        'Label2
        '
        Me.Label2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(12, 18)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(523, 54)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "Welcome to the Download QuickClick Solution Sets Wizard"
        '
        'WizardPage4
        '
        Me.WizardPage4.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.WizardPage4.AntiAlias = False
        Me.WizardPage4.BackColor = System.Drawing.Color.Transparent
        Me.WizardPage4.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.WizardPage4.Controls.Add(Me.lblLabelVersion)
        Me.WizardPage4.Controls.Add(Me.LabelModified)
        Me.WizardPage4.Controls.Add(Me.LabelCreated)
        Me.WizardPage4.Controls.Add(Me.picSolutionSet)
        Me.WizardPage4.Controls.Add(Me.lblLabelCreated)
        Me.WizardPage4.Controls.Add(Me.lblLabelModified)
        Me.WizardPage4.Controls.Add(Me.LabelVersion)
        Me.WizardPage4.Controls.Add(Me.LabelDescription)
        Me.WizardPage4.Controls.Add(Me.ListView1)
        Me.WizardPage4.Controls.Add(Me.LabelName)
        Me.WizardPage4.FinishButtonEnabled = DevComponents.DotNetBar.eWizardButtonState.[True]
        Me.WizardPage4.Location = New System.Drawing.Point(7, 57)
        Me.WizardPage4.Name = "WizardPage4"
        Me.WizardPage4.NextButtonVisible = DevComponents.DotNetBar.eWizardButtonState.[True]
        Me.WizardPage4.PageDescription = "Select the Solution Set you would like to download and click Finish"
        Me.WizardPage4.PageTitle = "Download Solution Set"
        Me.WizardPage4.Size = New System.Drawing.Size(539, 316)
        Me.WizardPage4.Style.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.WizardPage4.StyleMouseDown.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.WizardPage4.StyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.WizardPage4.TabIndex = 8
        '
        'lblLabelVersion
        '
        Me.lblLabelVersion.ForeColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lblLabelVersion.Location = New System.Drawing.Point(87, 224)
        Me.lblLabelVersion.Name = "lblLabelVersion"
        Me.lblLabelVersion.Size = New System.Drawing.Size(55, 16)
        Me.lblLabelVersion.TabIndex = 10
        Me.lblLabelVersion.Text = "Version:"
        '
        'LabelModified
        '
        Me.LabelModified.Location = New System.Drawing.Point(401, 224)
        Me.LabelModified.Name = "LabelModified"
        Me.LabelModified.Size = New System.Drawing.Size(124, 16)
        Me.LabelModified.TabIndex = 9
        Me.LabelModified.Text = "Modified"
        '
        'LabelCreated
        '
        Me.LabelCreated.Location = New System.Drawing.Point(401, 204)
        Me.LabelCreated.Name = "LabelCreated"
        Me.LabelCreated.Size = New System.Drawing.Size(124, 20)
        Me.LabelCreated.TabIndex = 8
        Me.LabelCreated.Text = "Created"
        '
        'picSolutionSet
        '
        Me.picSolutionSet.Image = My.Resources.Resources.package_48
        Me.picSolutionSet.Location = New System.Drawing.Point(8, 201)
        Me.picSolutionSet.Margin = New System.Windows.Forms.Padding(0)
        Me.picSolutionSet.Name = "picSolutionSet"
        Me.picSolutionSet.Size = New System.Drawing.Size(73, 70)
        Me.picSolutionSet.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.picSolutionSet.TabIndex = 7
        Me.picSolutionSet.TabStop = False
        '
        'lblLabelCreated
        '
        Me.lblLabelCreated.ForeColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lblLabelCreated.Location = New System.Drawing.Point(318, 204)
        Me.lblLabelCreated.Name = "lblLabelCreated"
        Me.lblLabelCreated.Size = New System.Drawing.Size(77, 20)
        Me.lblLabelCreated.TabIndex = 6
        Me.lblLabelCreated.Text = "Date created:"
        '
        'lblLabelModified
        '
        Me.lblLabelModified.ForeColor = System.Drawing.SystemColors.ControlDarkDark
        Me.lblLabelModified.Location = New System.Drawing.Point(318, 224)
        Me.lblLabelModified.Name = "lblLabelModified"
        Me.lblLabelModified.Size = New System.Drawing.Size(77, 16)
        Me.lblLabelModified.TabIndex = 5
        Me.lblLabelModified.Text = "Date modified:"
        '
        'LabelVersion
        '
        Me.LabelVersion.Location = New System.Drawing.Point(148, 224)
        Me.LabelVersion.Name = "LabelVersion"
        Me.LabelVersion.Size = New System.Drawing.Size(55, 16)
        Me.LabelVersion.TabIndex = 4
        Me.LabelVersion.Text = "Version"
        '
        'dlgDownloadPanels
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(553, 431)
        Me.Controls.Add(Me.Wizard2)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgDownloadPanels"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Download QuickClick Solution Sets"
        Me.Wizard2.ResumeLayout(False)
        Me.WizardPage3.ResumeLayout(False)
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.WizardPage4.ResumeLayout(False)
        CType(Me.picSolutionSet, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ListView1 As System.Windows.Forms.ListView
    Friend WithEvents LabelName As System.Windows.Forms.Label
    Friend WithEvents LabelDescription As System.Windows.Forms.Label
    Friend WithEvents Wizard2 As DevComponents.DotNetBar.Wizard
    Friend WithEvents WizardPage3 As DevComponents.DotNetBar.WizardPage
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents WizardPage4 As DevComponents.DotNetBar.WizardPage
    Friend WithEvents colName As System.Windows.Forms.ColumnHeader
    Friend WithEvents colAuthor As System.Windows.Forms.ColumnHeader
    Friend WithEvents colVersion As System.Windows.Forms.ColumnHeader
    Friend WithEvents colModified As System.Windows.Forms.ColumnHeader
    Friend WithEvents colCreated As System.Windows.Forms.ColumnHeader
    Friend WithEvents LabelVersion As System.Windows.Forms.Label
    Friend WithEvents lblLabelCreated As System.Windows.Forms.Label
    Friend WithEvents lblLabelModified As System.Windows.Forms.Label
    Friend WithEvents picSolutionSet As System.Windows.Forms.PictureBox
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents LabelCreated As System.Windows.Forms.Label
    Friend WithEvents LabelModified As System.Windows.Forms.Label
    Friend WithEvents lblLabelVersion As System.Windows.Forms.Label
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents LabelX8 As DevComponents.DotNetBar.LabelX
    Friend WithEvents LabelX1 As DevComponents.DotNetBar.LabelX
    Friend WithEvents LabelX2 As DevComponents.DotNetBar.LabelX
End Class
