Imports DevComponents.DotNetBar
Namespace MainApp.Form
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated(), _
 DoNotObfuscate()> _
Partial Class PublishToModuleWizard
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PublishToModuleWizard))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.Wizard1 = New DevComponents.DotNetBar.Wizard()
        Me.WizardPageStart = New DevComponents.DotNetBar.WizardPage()
        Me.lblClickNext = New DevComponents.DotNetBar.LabelX()
        Me.lblWelcomeSteps = New DevComponents.DotNetBar.LabelX()
        Me.imgWelcomeWizard = New System.Windows.Forms.PictureBox()
        Me.lblWelcomeIntro = New DevComponents.DotNetBar.LabelX()
        Me.lblWelcomePublishToModule = New System.Windows.Forms.Label()
        Me.WizardPageScope = New DevComponents.DotNetBar.WizardPage()
        Me.chkIncludeSubdir = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.txtStartPath = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.lblStartPath = New DevComponents.DotNetBar.LabelX()
        Me.cmdBrowse = New System.Windows.Forms.Button()
        Me.lblPublishScope = New DevComponents.DotNetBar.LabelX()
        Me.WizardPageSelectScripts = New DevComponents.DotNetBar.WizardPage()
        Me.tvwSelectScripts = New System.Windows.Forms.TreeView()
        Me.lblSelectScripts = New DevComponents.DotNetBar.LabelX()
        Me.WizardPageAnalysis = New DevComponents.DotNetBar.WizardPage()
        Me.DataGridViewXScript = New DevComponents.DotNetBar.Controls.DataGridViewX()
        Me.chkFilterFunctionsOnly = New System.Windows.Forms.CheckBox()
        Me.lblTotals = New System.Windows.Forms.Label()
        Me.lblReviewAnalysis = New DevComponents.DotNetBar.LabelX()
        Me.WizardPageManifest = New DevComponents.DotNetBar.WizardPage()
        Me.grdManifest = New System.Windows.Forms.PropertyGrid()
        Me.txtModuleName = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.lblModuleName = New DevComponents.DotNetBar.LabelX()
        Me.lblModuleCreation = New DevComponents.DotNetBar.LabelX()
        Me.WizardPageFinish = New DevComponents.DotNetBar.WizardPage()
        Me.lblInfo2 = New DevComponents.DotNetBar.LabelX()
        Me.cmdShowErrorDetails = New DevComponents.DotNetBar.ButtonX()
        Me.lblSummary = New DevComponents.DotNetBar.LabelX()
        Me.lblExample = New System.Windows.Forms.Label()
        Me.lblInfo = New DevComponents.DotNetBar.LabelX()
        Me.imgInfo = New System.Windows.Forms.PictureBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.Column1 = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.Column6 = New System.Windows.Forms.DataGridViewImageColumn()
        Me.colScript = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column5 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Wizard1.SuspendLayout()
        Me.WizardPageStart.SuspendLayout()
        CType(Me.imgWelcomeWizard, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.WizardPageScope.SuspendLayout()
        Me.WizardPageSelectScripts.SuspendLayout()
        Me.WizardPageAnalysis.SuspendLayout()
        CType(Me.DataGridViewXScript, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.WizardPageManifest.SuspendLayout()
        Me.WizardPageFinish.SuspendLayout()
        CType(Me.imgInfo, System.ComponentModel.ISupportInitialize).BeginInit()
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
        Me.Wizard1.FooterStyle.Class = My.Resources.Messages.txtTrial3
        Me.Wizard1.FooterStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.Wizard1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(15, Byte), Integer), CType(CType(57, Byte), Integer), CType(CType(129, Byte), Integer))
        Me.Wizard1.HeaderCaptionFont = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Wizard1.HeaderDescriptionIndent = 40
        Me.Wizard1.HeaderDescriptionVisible = False
        Me.Wizard1.HeaderHeight = 45
        Me.Wizard1.HeaderImage = CType(resources.GetObject("Wizard1.HeaderImage"), System.Drawing.Image)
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
        Me.Wizard1.HeaderStyle.Class = My.Resources.Messages.txtTrial3
        Me.Wizard1.HeaderStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.Wizard1.HeaderStyle.TextAlignment = DevComponents.DotNetBar.eStyleTextAlignment.Center
        Me.Wizard1.HeaderStyle.TextColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.Wizard1.HelpButtonVisible = False
        Me.Wizard1.LicenseKey = "YOUR-DOTNETBAR-LICENSE-KEY"
        Me.Wizard1.Name = "Wizard1"
        Me.Wizard1.WizardPages.AddRange(New DevComponents.DotNetBar.WizardPage() {Me.WizardPageStart, Me.WizardPageScope, Me.WizardPageSelectScripts, Me.WizardPageAnalysis, Me.WizardPageManifest, Me.WizardPageFinish})
        '
        'WizardPageStart
        '
        resources.ApplyResources(Me.WizardPageStart, "WizardPageStart")
        Me.WizardPageStart.BackColor = System.Drawing.Color.Transparent
        Me.WizardPageStart.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Metro
        Me.WizardPageStart.Controls.Add(Me.lblClickNext)
        Me.WizardPageStart.Controls.Add(Me.lblWelcomeSteps)
        Me.WizardPageStart.Controls.Add(Me.imgWelcomeWizard)
        Me.WizardPageStart.Controls.Add(Me.lblWelcomeIntro)
        Me.WizardPageStart.Controls.Add(Me.lblWelcomePublishToModule)
        Me.WizardPageStart.InteriorPage = False
        Me.WizardPageStart.Name = "WizardPageStart"
        '
        '
        '
        Me.WizardPageStart.Style.Class = My.Resources.Messages.txtTrial3
        Me.WizardPageStart.Style.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        '
        '
        Me.WizardPageStart.StyleMouseDown.Class = My.Resources.Messages.txtTrial3
        Me.WizardPageStart.StyleMouseDown.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        '
        '
        Me.WizardPageStart.StyleMouseOver.Class = My.Resources.Messages.txtTrial3
        Me.WizardPageStart.StyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'lblClickNext
        '
        '
        '
        '
        Me.lblClickNext.BackgroundStyle.Class = My.Resources.Messages.txtTrial3
        Me.lblClickNext.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        resources.ApplyResources(Me.lblClickNext, "lblClickNext")
        Me.lblClickNext.ForeColor = System.Drawing.Color.Black
        Me.lblClickNext.Name = "lblClickNext"
        '
        'lblWelcomeSteps
        '
        '
        '
        '
        Me.lblWelcomeSteps.BackgroundStyle.Class = My.Resources.Messages.txtTrial3
        Me.lblWelcomeSteps.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        resources.ApplyResources(Me.lblWelcomeSteps, "lblWelcomeSteps")
        Me.lblWelcomeSteps.ForeColor = System.Drawing.Color.Black
        Me.lblWelcomeSteps.Name = "lblWelcomeSteps"
        Me.lblWelcomeSteps.TextLineAlignment = System.Drawing.StringAlignment.Near
        '
        'imgWelcomeWizard
        '
        resources.ApplyResources(Me.imgWelcomeWizard, "imgWelcomeWizard")
        Me.imgWelcomeWizard.Name = "imgWelcomeWizard"
        Me.imgWelcomeWizard.TabStop = False
        '
        'lblWelcomeIntro
        '
        '
        '
        '
        Me.lblWelcomeIntro.BackgroundStyle.Class = My.Resources.Messages.txtTrial3
        Me.lblWelcomeIntro.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        resources.ApplyResources(Me.lblWelcomeIntro, "lblWelcomeIntro")
        Me.lblWelcomeIntro.ForeColor = System.Drawing.Color.Black
        Me.lblWelcomeIntro.Name = "lblWelcomeIntro"
        Me.lblWelcomeIntro.TextLineAlignment = System.Drawing.StringAlignment.Near
        '
        'lblWelcomePublishToModule
        '
        resources.ApplyResources(Me.lblWelcomePublishToModule, "lblWelcomePublishToModule")
        Me.lblWelcomePublishToModule.BackColor = System.Drawing.Color.Transparent
        Me.lblWelcomePublishToModule.Name = "lblWelcomePublishToModule"
        '
        'WizardPageScope
        '
        resources.ApplyResources(Me.WizardPageScope, "WizardPageScope")
        Me.WizardPageScope.AntiAlias = False
        Me.WizardPageScope.BackColor = System.Drawing.Color.Transparent
        Me.WizardPageScope.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Metro
        Me.WizardPageScope.Controls.Add(Me.chkIncludeSubdir)
        Me.WizardPageScope.Controls.Add(Me.txtStartPath)
        Me.WizardPageScope.Controls.Add(Me.lblStartPath)
        Me.WizardPageScope.Controls.Add(Me.cmdBrowse)
        Me.WizardPageScope.Controls.Add(Me.lblPublishScope)
        Me.WizardPageScope.Name = "WizardPageScope"
        Me.WizardPageScope.NextButtonEnabled = DevComponents.DotNetBar.eWizardButtonState.True
        '
        '
        '
        Me.WizardPageScope.Style.Class = My.Resources.Messages.txtTrial3
        Me.WizardPageScope.Style.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        '
        '
        Me.WizardPageScope.StyleMouseDown.Class = My.Resources.Messages.txtTrial3
        Me.WizardPageScope.StyleMouseDown.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        '
        '
        Me.WizardPageScope.StyleMouseOver.Class = My.Resources.Messages.txtTrial3
        Me.WizardPageScope.StyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'chkIncludeSubdir
        '
        '
        '
        '
        Me.chkIncludeSubdir.BackgroundStyle.Class = My.Resources.Messages.txtTrial3
        Me.chkIncludeSubdir.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.chkIncludeSubdir.Checked = True
        Me.chkIncludeSubdir.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkIncludeSubdir.CheckValue = "Y"
        resources.ApplyResources(Me.chkIncludeSubdir, "chkIncludeSubdir")
        Me.chkIncludeSubdir.Name = "chkIncludeSubdir"
        Me.chkIncludeSubdir.Style = DevComponents.DotNetBar.eDotNetBarStyle.Metro
        '
        'txtStartPath
        '
        Me.txtStartPath.Border.Class = "TextBoxBorder"
        Me.txtStartPath.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        resources.ApplyResources(Me.txtStartPath, "txtStartPath")
        Me.txtStartPath.Name = "txtStartPath"
        '
        'lblStartPath
        '
        '
        '
        '
        Me.lblStartPath.BackgroundStyle.Class = My.Resources.Messages.txtTrial3
        Me.lblStartPath.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.lblStartPath.ForeColor = System.Drawing.Color.Black
        resources.ApplyResources(Me.lblStartPath, "lblStartPath")
        Me.lblStartPath.Name = "lblStartPath"
        '
        'cmdBrowse
        '
        resources.ApplyResources(Me.cmdBrowse, "cmdBrowse")
        Me.cmdBrowse.Name = "cmdBrowse"
        Me.cmdBrowse.UseVisualStyleBackColor = True
        '
        'lblPublishScope
        '
        '
        '
        '
        Me.lblPublishScope.BackgroundStyle.Class = My.Resources.Messages.txtTrial3
        Me.lblPublishScope.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        resources.ApplyResources(Me.lblPublishScope, "lblPublishScope")
        Me.lblPublishScope.ForeColor = System.Drawing.Color.Black
        Me.lblPublishScope.Name = "lblPublishScope"
        Me.lblPublishScope.TextLineAlignment = System.Drawing.StringAlignment.Near
        '
        'WizardPageSelectScripts
        '
        resources.ApplyResources(Me.WizardPageSelectScripts, "WizardPageSelectScripts")
        Me.WizardPageSelectScripts.AntiAlias = False
        Me.WizardPageSelectScripts.BackColor = System.Drawing.Color.Transparent
        Me.WizardPageSelectScripts.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Metro
        Me.WizardPageSelectScripts.Controls.Add(Me.tvwSelectScripts)
        Me.WizardPageSelectScripts.Controls.Add(Me.lblSelectScripts)
        Me.WizardPageSelectScripts.Name = "WizardPageSelectScripts"
        Me.WizardPageSelectScripts.NextButtonEnabled = DevComponents.DotNetBar.eWizardButtonState.True
        '
        '
        '
        Me.WizardPageSelectScripts.Style.Class = My.Resources.Messages.txtTrial3
        Me.WizardPageSelectScripts.Style.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        '
        '
        Me.WizardPageSelectScripts.StyleMouseDown.Class = My.Resources.Messages.txtTrial3
        Me.WizardPageSelectScripts.StyleMouseDown.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        '
        '
        Me.WizardPageSelectScripts.StyleMouseOver.Class = My.Resources.Messages.txtTrial3
        Me.WizardPageSelectScripts.StyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'tvwSelectScripts
        '
        resources.ApplyResources(Me.tvwSelectScripts, "tvwSelectScripts")
        Me.tvwSelectScripts.CheckBoxes = True
        Me.tvwSelectScripts.Name = "tvwSelectScripts"
        '
        'lblSelectScripts
        '
        '
        '
        '
        Me.lblSelectScripts.BackgroundStyle.Class = My.Resources.Messages.txtTrial3
        Me.lblSelectScripts.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        resources.ApplyResources(Me.lblSelectScripts, "lblSelectScripts")
        Me.lblSelectScripts.ForeColor = System.Drawing.Color.Black
        Me.lblSelectScripts.Name = "lblSelectScripts"
        Me.lblSelectScripts.TextLineAlignment = System.Drawing.StringAlignment.Near
        '
        'WizardPageAnalysis
        '
        resources.ApplyResources(Me.WizardPageAnalysis, "WizardPageAnalysis")
        Me.WizardPageAnalysis.AntiAlias = False
        Me.WizardPageAnalysis.BackColor = System.Drawing.Color.Transparent
        Me.WizardPageAnalysis.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Metro
        Me.WizardPageAnalysis.Controls.Add(Me.DataGridViewXScript)
        Me.WizardPageAnalysis.Controls.Add(Me.chkFilterFunctionsOnly)
        Me.WizardPageAnalysis.Controls.Add(Me.lblTotals)
        Me.WizardPageAnalysis.Controls.Add(Me.lblReviewAnalysis)
        Me.WizardPageAnalysis.Name = "WizardPageAnalysis"
        '
        '
        '
        Me.WizardPageAnalysis.Style.Class = My.Resources.Messages.txtTrial3
        Me.WizardPageAnalysis.Style.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        '
        '
        Me.WizardPageAnalysis.StyleMouseDown.Class = My.Resources.Messages.txtTrial3
        Me.WizardPageAnalysis.StyleMouseDown.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        '
        '
        Me.WizardPageAnalysis.StyleMouseOver.Class = My.Resources.Messages.txtTrial3
        Me.WizardPageAnalysis.StyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'DataGridViewXScript
        '
        Me.DataGridViewXScript.AllowUserToAddRows = False
        Me.DataGridViewXScript.AllowUserToDeleteRows = False
        Me.DataGridViewXScript.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridViewXScript.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column1, Me.Column6, Me.colScript, Me.Column2, Me.Column3, Me.Column4, Me.Column5})
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(15, Byte), Integer), CType(CType(57, Byte), Integer), CType(CType(129, Byte), Integer))
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.Color.FromArgb(CType(CType(15, Byte), Integer), CType(CType(57, Byte), Integer), CType(CType(129, Byte), Integer))
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DataGridViewXScript.DefaultCellStyle = DataGridViewCellStyle1
        Me.DataGridViewXScript.GridColor = System.Drawing.Color.FromArgb(CType(CType(208, Byte), Integer), CType(CType(215, Byte), Integer), CType(CType(229, Byte), Integer))
        resources.ApplyResources(Me.DataGridViewXScript, "DataGridViewXScript")
        Me.DataGridViewXScript.Name = "DataGridViewXScript"
        Me.DataGridViewXScript.ReadOnly = True
        Me.DataGridViewXScript.RowHeadersVisible = False
        '
        'chkFilterFunctionsOnly
        '
        resources.ApplyResources(Me.chkFilterFunctionsOnly, "chkFilterFunctionsOnly")
        Me.chkFilterFunctionsOnly.Name = "chkFilterFunctionsOnly"
        Me.chkFilterFunctionsOnly.UseVisualStyleBackColor = True
        '
        'lblTotals
        '
        resources.ApplyResources(Me.lblTotals, "lblTotals")
        Me.lblTotals.Name = "lblTotals"
        '
        'lblReviewAnalysis
        '
        '
        '
        '
        Me.lblReviewAnalysis.BackgroundStyle.Class = My.Resources.Messages.txtTrial3
        Me.lblReviewAnalysis.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        resources.ApplyResources(Me.lblReviewAnalysis, "lblReviewAnalysis")
        Me.lblReviewAnalysis.ForeColor = System.Drawing.Color.Black
        Me.lblReviewAnalysis.Name = "lblReviewAnalysis"
        Me.lblReviewAnalysis.TextLineAlignment = System.Drawing.StringAlignment.Near
        '
        'WizardPageManifest
        '
        resources.ApplyResources(Me.WizardPageManifest, "WizardPageManifest")
        Me.WizardPageManifest.BackColor = System.Drawing.Color.Transparent
        Me.WizardPageManifest.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Metro
        Me.WizardPageManifest.Controls.Add(Me.grdManifest)
        Me.WizardPageManifest.Controls.Add(Me.txtModuleName)
        Me.WizardPageManifest.Controls.Add(Me.lblModuleName)
        Me.WizardPageManifest.Controls.Add(Me.lblModuleCreation)
        Me.WizardPageManifest.Name = "WizardPageManifest"
        '
        '
        '
        Me.WizardPageManifest.Style.Class = My.Resources.Messages.txtTrial3
        Me.WizardPageManifest.Style.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        '
        '
        Me.WizardPageManifest.StyleMouseDown.Class = My.Resources.Messages.txtTrial3
        Me.WizardPageManifest.StyleMouseDown.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        '
        '
        Me.WizardPageManifest.StyleMouseOver.Class = My.Resources.Messages.txtTrial3
        Me.WizardPageManifest.StyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'grdManifest
        '
        resources.ApplyResources(Me.grdManifest, "grdManifest")
        Me.grdManifest.Name = "grdManifest"
        '
        'txtModuleName
        '
        Me.txtModuleName.Border.Class = "TextBoxBorder"
        Me.txtModuleName.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        resources.ApplyResources(Me.txtModuleName, "txtModuleName")
        Me.txtModuleName.Name = "txtModuleName"
        '
        'lblModuleName
        '
        '
        '
        '
        Me.lblModuleName.BackgroundStyle.Class = My.Resources.Messages.txtTrial3
        Me.lblModuleName.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.lblModuleName.ForeColor = System.Drawing.Color.Black
        resources.ApplyResources(Me.lblModuleName, "lblModuleName")
        Me.lblModuleName.Name = "lblModuleName"
        '
        'lblModuleCreation
        '
        '
        '
        '
        Me.lblModuleCreation.BackgroundStyle.Class = My.Resources.Messages.txtTrial3
        Me.lblModuleCreation.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        resources.ApplyResources(Me.lblModuleCreation, "lblModuleCreation")
        Me.lblModuleCreation.ForeColor = System.Drawing.Color.Black
        Me.lblModuleCreation.Name = "lblModuleCreation"
        Me.lblModuleCreation.TextLineAlignment = System.Drawing.StringAlignment.Near
        '
        'WizardPageFinish
        '
        resources.ApplyResources(Me.WizardPageFinish, "WizardPageFinish")
        Me.WizardPageFinish.AntiAlias = False
        Me.WizardPageFinish.BackColor = System.Drawing.Color.Transparent
        Me.WizardPageFinish.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Metro
        Me.WizardPageFinish.Controls.Add(Me.lblInfo2)
        Me.WizardPageFinish.Controls.Add(Me.cmdShowErrorDetails)
        Me.WizardPageFinish.Controls.Add(Me.lblSummary)
        Me.WizardPageFinish.Controls.Add(Me.lblExample)
        Me.WizardPageFinish.Controls.Add(Me.lblInfo)
        Me.WizardPageFinish.Controls.Add(Me.imgInfo)
        Me.WizardPageFinish.Controls.Add(Me.Label9)
        Me.WizardPageFinish.Name = "WizardPageFinish"
        '
        '
        '
        Me.WizardPageFinish.Style.Class = My.Resources.Messages.txtTrial3
        Me.WizardPageFinish.Style.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        '
        '
        Me.WizardPageFinish.StyleMouseDown.Class = My.Resources.Messages.txtTrial3
        Me.WizardPageFinish.StyleMouseDown.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        '
        '
        Me.WizardPageFinish.StyleMouseOver.Class = My.Resources.Messages.txtTrial3
        Me.WizardPageFinish.StyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'lblInfo2
        '
        '
        '
        '
        Me.lblInfo2.BackgroundStyle.Class = My.Resources.Messages.txtTrial3
        Me.lblInfo2.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        resources.ApplyResources(Me.lblInfo2, "lblInfo2")
        Me.lblInfo2.ForeColor = System.Drawing.Color.Black
        Me.lblInfo2.Name = "lblInfo2"
        Me.lblInfo2.TextLineAlignment = System.Drawing.StringAlignment.Near
        '
        'cmdShowErrorDetails
        '
        Me.cmdShowErrorDetails.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.cmdShowErrorDetails.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueWithBackground
        resources.ApplyResources(Me.cmdShowErrorDetails, "cmdShowErrorDetails")
        Me.cmdShowErrorDetails.Name = "cmdShowErrorDetails"
        Me.cmdShowErrorDetails.Style = DevComponents.DotNetBar.eDotNetBarStyle.Metro
        '
        'lblSummary
        '
        '
        '
        '
        Me.lblSummary.BackgroundStyle.Class = My.Resources.Messages.txtTrial3
        Me.lblSummary.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        resources.ApplyResources(Me.lblSummary, "lblSummary")
        Me.lblSummary.ForeColor = System.Drawing.Color.Black
        Me.lblSummary.Name = "lblSummary"
        Me.lblSummary.TextLineAlignment = System.Drawing.StringAlignment.Near
        '
        'lblExample
        '
        resources.ApplyResources(Me.lblExample, "lblExample")
        Me.lblExample.BackColor = System.Drawing.Color.Transparent
        Me.lblExample.ForeColor = System.Drawing.Color.Black
        Me.lblExample.Name = "lblExample"
        '
        'lblInfo
        '
        '
        '
        '
        Me.lblInfo.BackgroundStyle.Class = My.Resources.Messages.txtTrial3
        Me.lblInfo.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        resources.ApplyResources(Me.lblInfo, "lblInfo")
        Me.lblInfo.ForeColor = System.Drawing.Color.Black
        Me.lblInfo.Name = "lblInfo"
        Me.lblInfo.TextLineAlignment = System.Drawing.StringAlignment.Near
        '
        'imgInfo
        '
        resources.ApplyResources(Me.imgInfo, "imgInfo")
        Me.imgInfo.Name = "imgInfo"
        Me.imgInfo.TabStop = False
        '
        'Label9
        '
        Me.Label9.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.Label9, "Label9")
        Me.Label9.ForeColor = System.Drawing.Color.Black
        Me.Label9.Name = "Label9"
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "OK")
        Me.ImageList1.Images.SetKeyName(1, "Warning")
        Me.ImageList1.Images.SetKeyName(2, "Error")
        Me.ImageList1.Images.SetKeyName(3, "InLine")
        Me.ImageList1.Images.SetKeyName(4, "Syntax")
        '
        'Column1
        '
        Me.Column1.HeaderText = My.Resources.Messages.txtTrial3
        Me.Column1.Name = "Column1"
        Me.Column1.ReadOnly = True
        Me.Column1.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        resources.ApplyResources(Me.Column1, "Column1")
        '
        'Column6
        '
        Me.Column6.HeaderText = My.Resources.Messages.txtTrial3
        Me.Column6.Name = "Column6"
        Me.Column6.ReadOnly = True
        Me.Column6.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        resources.ApplyResources(Me.Column6, "Column6")
        '
        'colScript
        '
        resources.ApplyResources(Me.colScript, "colScript")
        Me.colScript.Name = "colScript"
        Me.colScript.ReadOnly = True
        '
        'Column2
        '
        resources.ApplyResources(Me.Column2, "Column2")
        Me.Column2.Name = "Column2"
        Me.Column2.ReadOnly = True
        Me.Column2.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Column2.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'Column3
        '
        resources.ApplyResources(Me.Column3, "Column3")
        Me.Column3.Name = "Column3"
        Me.Column3.ReadOnly = True
        Me.Column3.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.Column3.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'Column4
        '
        resources.ApplyResources(Me.Column4, "Column4")
        Me.Column4.Name = "Column4"
        Me.Column4.ReadOnly = True
        Me.Column4.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        '
        'Column5
        '
        Me.Column5.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        resources.ApplyResources(Me.Column5, "Column5")
        Me.Column5.Name = "Column5"
        Me.Column5.ReadOnly = True
        '
        'PublishToModuleWizard
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.Controls.Add(Me.Wizard1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "PublishToModuleWizard"
        Me.ShowInTaskbar = False
        Me.Wizard1.ResumeLayout(False)
        Me.WizardPageStart.ResumeLayout(False)
        CType(Me.imgWelcomeWizard, System.ComponentModel.ISupportInitialize).EndInit()
        Me.WizardPageScope.ResumeLayout(False)
        Me.WizardPageSelectScripts.ResumeLayout(False)
        Me.WizardPageAnalysis.ResumeLayout(False)
        Me.WizardPageAnalysis.PerformLayout()
        CType(Me.DataGridViewXScript, System.ComponentModel.ISupportInitialize).EndInit()
        Me.WizardPageManifest.ResumeLayout(False)
        Me.WizardPageFinish.ResumeLayout(False)
        Me.WizardPageFinish.PerformLayout()
        CType(Me.imgInfo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Wizard1 As DevComponents.DotNetBar.Wizard
    Friend WithEvents WizardPageStart As DevComponents.DotNetBar.WizardPage
    Friend WithEvents lblWelcomePublishToModule As System.Windows.Forms.Label
    Friend WithEvents WizardPageFinish As DevComponents.DotNetBar.WizardPage
    Friend WithEvents WizardPageScope As DevComponents.DotNetBar.WizardPage
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents lblWelcomeIntro As DevComponents.DotNetBar.LabelX
    Friend WithEvents lblPublishScope As DevComponents.DotNetBar.LabelX
    Friend WithEvents WizardPageManifest As DevComponents.DotNetBar.WizardPage
    Friend WithEvents lblModuleCreation As DevComponents.DotNetBar.LabelX
    Friend WithEvents WizardPageAnalysis As DevComponents.DotNetBar.WizardPage
    Friend WithEvents imgWelcomeWizard As System.Windows.Forms.PictureBox
    Friend WithEvents lblClickNext As DevComponents.DotNetBar.LabelX
    Friend WithEvents lblWelcomeSteps As DevComponents.DotNetBar.LabelX
    Friend WithEvents lblReviewAnalysis As DevComponents.DotNetBar.LabelX
    Friend WithEvents lblExample As System.Windows.Forms.Label
    Friend WithEvents lblInfo As DevComponents.DotNetBar.LabelX
    Friend WithEvents imgInfo As System.Windows.Forms.PictureBox
    Friend WithEvents txtStartPath As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents lblStartPath As DevComponents.DotNetBar.LabelX
    Friend WithEvents cmdBrowse As System.Windows.Forms.Button
    Friend WithEvents chkIncludeSubdir As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents WizardPageSelectScripts As DevComponents.DotNetBar.WizardPage
    Friend WithEvents txtModuleName As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents lblModuleName As DevComponents.DotNetBar.LabelX
    Friend WithEvents tvwSelectScripts As System.Windows.Forms.TreeView
    Friend WithEvents lblSelectScripts As DevComponents.DotNetBar.LabelX
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents grdManifest As System.Windows.Forms.PropertyGrid
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents lblSummary As DevComponents.DotNetBar.LabelX
    Friend WithEvents cmdShowErrorDetails As DevComponents.DotNetBar.ButtonX
    Friend WithEvents lblTotals As System.Windows.Forms.Label
    Friend WithEvents chkFilterFunctionsOnly As System.Windows.Forms.CheckBox
    Friend WithEvents lblInfo2 As DevComponents.DotNetBar.LabelX
    Friend WithEvents DataGridViewXScript As DevComponents.DotNetBar.Controls.DataGridViewX
    Friend WithEvents Column1 As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents Column6 As System.Windows.Forms.DataGridViewImageColumn
    Friend WithEvents colScript As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column5 As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
End Namespace
