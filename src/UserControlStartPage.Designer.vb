<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UserControlStartPage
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
        Me.components = New System.ComponentModel.Container
        Me.ButtonItemNewPS1 = New DevComponents.DotNetBar.ButtonItem
        Me.ButtonItemNewPSM = New DevComponents.DotNetBar.ButtonItem
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer
        Me.ExpandablePanel3 = New DevComponents.DotNetBar.ExpandablePanel
        Me.ItemPanelNews = New DevComponents.DotNetBar.ItemPanel
        Me.ButtonItemAdd = New DevComponents.DotNetBar.ButtonItem
        Me.ExpandablePanel2 = New DevComponents.DotNetBar.ExpandablePanel
        Me.ItemPanelRecent = New DevComponents.DotNetBar.ItemPanel
        Me.ExpandablePanel1 = New DevComponents.DotNetBar.ExpandablePanel
        Me.ItemPanelTask = New DevComponents.DotNetBar.ItemPanel
        Me.TabControlStart = New DevComponents.DotNetBar.TabControl
        Me.TabControlPanel1 = New DevComponents.DotNetBar.TabControlPanel
        Me.UserControlHelpList1 = New PSP.UserControlHelpList
        Me.TabItemGetStarted = New DevComponents.DotNetBar.TabItem(Me.components)
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.AddToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.DeleteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.PanelEx1 = New DevComponents.DotNetBar.PanelEx
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.ExpandablePanel3.SuspendLayout()
        Me.ExpandablePanel2.SuspendLayout()
        Me.ExpandablePanel1.SuspendLayout()
        CType(Me.TabControlStart, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabControlStart.SuspendLayout()
        Me.TabControlPanel1.SuspendLayout()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.PanelEx1.SuspendLayout()
        Me.SuspendLayout()
        '
        'ButtonItemNewPS1
        '
        Me.ButtonItemNewPS1.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.ButtonItemNewPS1.CanCustomize = False
        Me.ButtonItemNewPS1.Cursor = System.Windows.Forms.Cursors.Hand
        Me.ButtonItemNewPS1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(1, Byte), Integer), CType(CType(36, Byte), Integer), CType(CType(86, Byte), Integer))
        Me.ButtonItemNewPS1.HotFontUnderline = True
        Me.ButtonItemNewPS1.HotForeColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(142, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ButtonItemNewPS1.HotTrackingStyle = DevComponents.DotNetBar.eHotTrackingStyle.Image
        Me.ButtonItemNewPS1.Image = My.Resources.Resources.powershell16NEW
        Me.ButtonItemNewPS1.Name = "ButtonItemNewPS1"
        Me.ButtonItemNewPS1.Text = "New PowerShell Script"
        '
        'ButtonItemNewPSM
        '
        Me.ButtonItemNewPSM.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.ButtonItemNewPSM.CanCustomize = False
        Me.ButtonItemNewPSM.ColorTable = DevComponents.DotNetBar.eButtonColor.Office2007WithBackground
        Me.ButtonItemNewPSM.Cursor = System.Windows.Forms.Cursors.Hand
        Me.ButtonItemNewPSM.ForeColor = System.Drawing.Color.FromArgb(CType(CType(1, Byte), Integer), CType(CType(36, Byte), Integer), CType(CType(86, Byte), Integer))
        Me.ButtonItemNewPSM.HotFontUnderline = True
        Me.ButtonItemNewPSM.HotForeColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(142, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ButtonItemNewPSM.HotTrackingStyle = DevComponents.DotNetBar.eHotTrackingStyle.Image
        Me.ButtonItemNewPSM.Image = My.Resources.Resources.powershell16NEW
        Me.ButtonItemNewPSM.Name = "ButtonItemNewPSM"
        Me.ButtonItemNewPSM.Text = "New PowerShell Module"
        '
        'PictureBox1
        '
        Me.PictureBox1.BackColor = System.Drawing.Color.White
        Me.PictureBox1.Dock = System.Windows.Forms.DockStyle.Top
        Me.PictureBox1.Image = My.Resources.Resources.Start_Page_banner2
        Me.PictureBox1.InitialImage = My.Resources.Resources.Start_Page_banner2
        Me.PictureBox1.Location = New System.Drawing.Point(0, 0)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(1007, 66)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox1.TabIndex = 0
        Me.PictureBox1.TabStop = False
        '
        'SplitContainer1
        '
        Me.SplitContainer1.BackColor = System.Drawing.Color.White
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 66)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.ExpandablePanel3)
        Me.SplitContainer1.Panel1.Controls.Add(Me.ExpandablePanel2)
        Me.SplitContainer1.Panel1.Controls.Add(Me.ExpandablePanel1)
        Me.SplitContainer1.Panel1MinSize = 150
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.TabControlStart)
        Me.SplitContainer1.Size = New System.Drawing.Size(1007, 439)
        Me.SplitContainer1.SplitterDistance = 211
        Me.SplitContainer1.TabIndex = 1
        '
        'ExpandablePanel3
        '
        Me.ExpandablePanel3.CanvasColor = System.Drawing.SystemColors.Control
        Me.ExpandablePanel3.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.ExpandablePanel3.Controls.Add(Me.ItemPanelNews)
        Me.ExpandablePanel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ExpandablePanel3.Location = New System.Drawing.Point(0, 217)
        Me.ExpandablePanel3.Name = "ExpandablePanel3"
        Me.ExpandablePanel3.Size = New System.Drawing.Size(211, 222)
        Me.ExpandablePanel3.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.ExpandablePanel3.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.BarBackground
        Me.ExpandablePanel3.Style.BackColor2.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.BarBackground2
        Me.ExpandablePanel3.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.ExpandablePanel3.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.BarDockedBorder
        Me.ExpandablePanel3.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.ItemText
        Me.ExpandablePanel3.Style.GradientAngle = 90
        Me.ExpandablePanel3.StyleMouseDown.Alignment = System.Drawing.StringAlignment.Center
        Me.ExpandablePanel3.StyleMouseDown.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.ItemPressedBackground
        Me.ExpandablePanel3.StyleMouseDown.BackColor2.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.ItemPressedBackground2
        Me.ExpandablePanel3.StyleMouseDown.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.ItemPressedBorder
        Me.ExpandablePanel3.StyleMouseDown.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.ItemPressedText
        Me.ExpandablePanel3.StyleMouseOver.Alignment = System.Drawing.StringAlignment.Center
        Me.ExpandablePanel3.StyleMouseOver.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.ItemHotBackground
        Me.ExpandablePanel3.StyleMouseOver.BackColor2.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.ItemHotBackground2
        Me.ExpandablePanel3.StyleMouseOver.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.ItemHotBorder
        Me.ExpandablePanel3.StyleMouseOver.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.ItemHotText
        Me.ExpandablePanel3.TabIndex = 2
        Me.ExpandablePanel3.TitleHeight = 21
        Me.ExpandablePanel3.TitleStyle.Alignment = System.Drawing.StringAlignment.Center
        Me.ExpandablePanel3.TitleStyle.BackColor1.Color = System.Drawing.Color.White
        Me.ExpandablePanel3.TitleStyle.BackColor2.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.BarBackground
        Me.ExpandablePanel3.TitleStyle.Border = DevComponents.DotNetBar.eBorderType.RaisedInner
        Me.ExpandablePanel3.TitleStyle.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.BarBackground
        Me.ExpandablePanel3.TitleStyle.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.ExpandablePanel3.TitleStyle.GradientAngle = 90
        Me.ExpandablePanel3.TitleText = "News"
        '
        'ItemPanelNews
        '
        Me.ItemPanelNews.AutoScroll = True
        Me.ItemPanelNews.BackColor = System.Drawing.Color.Transparent
        Me.ItemPanelNews.BackgroundStyle.BackColor = System.Drawing.Color.White
        Me.ItemPanelNews.BackgroundStyle.BorderBottomWidth = 1
        Me.ItemPanelNews.BackgroundStyle.BorderColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.BarBackground
        Me.ItemPanelNews.BackgroundStyle.BorderLeftWidth = 1
        Me.ItemPanelNews.BackgroundStyle.BorderRightWidth = 1
        Me.ItemPanelNews.BackgroundStyle.BorderTopWidth = 1
        Me.ItemPanelNews.BackgroundStyle.Class = My.Resources.Messages.licInfo2
        Me.ItemPanelNews.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ItemPanelNews.ContainerControlProcessDialogKey = True
        Me.ItemPanelNews.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ItemPanelNews.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ButtonItemAdd})
        Me.ItemPanelNews.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.ItemPanelNews.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.ItemPanelNews.Location = New System.Drawing.Point(0, 21)
        Me.ItemPanelNews.Name = "ItemPanelNews"
        Me.ItemPanelNews.Size = New System.Drawing.Size(211, 201)
        Me.ItemPanelNews.TabIndex = 2
        Me.ItemPanelNews.Text = "ItemPanel1"
        '
        'ButtonItemAdd
        '
        Me.ButtonItemAdd.ColorTable = DevComponents.DotNetBar.eButtonColor.Office2007WithBackground
        Me.ButtonItemAdd.HotFontUnderline = True
        Me.ButtonItemAdd.HotTrackingStyle = DevComponents.DotNetBar.eHotTrackingStyle.Image
        Me.ButtonItemAdd.Name = "ButtonItemAdd"
        Me.ButtonItemAdd.Text = "Add"
        Me.ButtonItemAdd.Tooltip = "Add a new RSS feed"
        '
        'ExpandablePanel2
        '
        Me.ExpandablePanel2.CanvasColor = System.Drawing.SystemColors.Control
        Me.ExpandablePanel2.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.ExpandablePanel2.Controls.Add(Me.ItemPanelRecent)
        Me.ExpandablePanel2.Dock = System.Windows.Forms.DockStyle.Top
        Me.ExpandablePanel2.Location = New System.Drawing.Point(0, 80)
        Me.ExpandablePanel2.Name = "ExpandablePanel2"
        Me.ExpandablePanel2.Size = New System.Drawing.Size(211, 137)
        Me.ExpandablePanel2.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.ExpandablePanel2.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.BarBackground
        Me.ExpandablePanel2.Style.BackColor2.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.BarBackground2
        Me.ExpandablePanel2.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.ExpandablePanel2.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.BarDockedBorder
        Me.ExpandablePanel2.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.ItemText
        Me.ExpandablePanel2.Style.GradientAngle = 90
        Me.ExpandablePanel2.StyleMouseDown.Alignment = System.Drawing.StringAlignment.Center
        Me.ExpandablePanel2.StyleMouseDown.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.ItemPressedBackground
        Me.ExpandablePanel2.StyleMouseDown.BackColor2.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.ItemPressedBackground2
        Me.ExpandablePanel2.StyleMouseDown.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.ItemPressedBorder
        Me.ExpandablePanel2.StyleMouseDown.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.ItemPressedText
        Me.ExpandablePanel2.StyleMouseOver.Alignment = System.Drawing.StringAlignment.Center
        Me.ExpandablePanel2.StyleMouseOver.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.ItemHotBackground
        Me.ExpandablePanel2.StyleMouseOver.BackColor2.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.ItemHotBackground2
        Me.ExpandablePanel2.StyleMouseOver.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.ItemHotBorder
        Me.ExpandablePanel2.StyleMouseOver.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.ItemHotText
        Me.ExpandablePanel2.TabIndex = 1
        Me.ExpandablePanel2.TitleHeight = 21
        Me.ExpandablePanel2.TitleStyle.Alignment = System.Drawing.StringAlignment.Center
        Me.ExpandablePanel2.TitleStyle.BackColor1.Color = System.Drawing.Color.White
        Me.ExpandablePanel2.TitleStyle.BackColor2.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.BarBackground
        Me.ExpandablePanel2.TitleStyle.Border = DevComponents.DotNetBar.eBorderType.RaisedInner
        Me.ExpandablePanel2.TitleStyle.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.BarBackground
        Me.ExpandablePanel2.TitleStyle.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.ExpandablePanel2.TitleStyle.GradientAngle = 90
        Me.ExpandablePanel2.TitleText = "Recent Files"
        '
        'ItemPanelRecent
        '
        Me.ItemPanelRecent.AutoScroll = True
        Me.ItemPanelRecent.BackColor = System.Drawing.Color.Transparent
        Me.ItemPanelRecent.BackgroundStyle.BackColor = System.Drawing.Color.White
        Me.ItemPanelRecent.BackgroundStyle.BorderBottomWidth = 1
        Me.ItemPanelRecent.BackgroundStyle.BorderColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.BarBackground
        Me.ItemPanelRecent.BackgroundStyle.BorderLeftWidth = 1
        Me.ItemPanelRecent.BackgroundStyle.BorderRightWidth = 1
        Me.ItemPanelRecent.BackgroundStyle.BorderTopWidth = 1
        Me.ItemPanelRecent.BackgroundStyle.Class = My.Resources.Messages.licInfo2
        Me.ItemPanelRecent.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ItemPanelRecent.ContainerControlProcessDialogKey = True
        Me.ItemPanelRecent.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ItemPanelRecent.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.ItemPanelRecent.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.ItemPanelRecent.Location = New System.Drawing.Point(0, 21)
        Me.ItemPanelRecent.Name = "ItemPanelRecent"
        Me.ItemPanelRecent.Size = New System.Drawing.Size(211, 116)
        Me.ItemPanelRecent.TabIndex = 1
        Me.ItemPanelRecent.Text = "ItemPanel1"
        '
        'ExpandablePanel1
        '
        Me.ExpandablePanel1.CanvasColor = System.Drawing.SystemColors.Control
        Me.ExpandablePanel1.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.ExpandablePanel1.Controls.Add(Me.ItemPanelTask)
        Me.ExpandablePanel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.ExpandablePanel1.Location = New System.Drawing.Point(0, 0)
        Me.ExpandablePanel1.Name = "ExpandablePanel1"
        Me.ExpandablePanel1.Size = New System.Drawing.Size(211, 80)
        Me.ExpandablePanel1.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.ExpandablePanel1.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.BarBackground
        Me.ExpandablePanel1.Style.BackColor2.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.BarBackground2
        Me.ExpandablePanel1.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.ExpandablePanel1.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.BarDockedBorder
        Me.ExpandablePanel1.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.ItemText
        Me.ExpandablePanel1.Style.GradientAngle = 90
        Me.ExpandablePanel1.StyleMouseDown.Alignment = System.Drawing.StringAlignment.Center
        Me.ExpandablePanel1.StyleMouseDown.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.ItemPressedBackground
        Me.ExpandablePanel1.StyleMouseDown.BackColor2.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.ItemPressedBackground2
        Me.ExpandablePanel1.StyleMouseDown.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.ItemPressedBorder
        Me.ExpandablePanel1.StyleMouseDown.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.ItemPressedText
        Me.ExpandablePanel1.StyleMouseOver.Alignment = System.Drawing.StringAlignment.Center
        Me.ExpandablePanel1.StyleMouseOver.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.ItemHotBackground
        Me.ExpandablePanel1.StyleMouseOver.BackColor2.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.ItemHotBackground2
        Me.ExpandablePanel1.StyleMouseOver.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.ItemHotBorder
        Me.ExpandablePanel1.StyleMouseOver.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.ItemHotText
        Me.ExpandablePanel1.TabIndex = 0
        Me.ExpandablePanel1.TitleHeight = 21
        Me.ExpandablePanel1.TitleStyle.Alignment = System.Drawing.StringAlignment.Center
        Me.ExpandablePanel1.TitleStyle.BackColor1.Color = System.Drawing.Color.White
        Me.ExpandablePanel1.TitleStyle.BackColor2.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.BarBackground
        Me.ExpandablePanel1.TitleStyle.Border = DevComponents.DotNetBar.eBorderType.RaisedInner
        Me.ExpandablePanel1.TitleStyle.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.BarBackground
        Me.ExpandablePanel1.TitleStyle.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.ExpandablePanel1.TitleStyle.GradientAngle = 90
        Me.ExpandablePanel1.TitleText = "Task"
        '
        'ItemPanelTask
        '
        Me.ItemPanelTask.AutoScroll = True
        Me.ItemPanelTask.BackColor = System.Drawing.Color.Transparent
        Me.ItemPanelTask.BackgroundStyle.BackColor = System.Drawing.Color.White
        Me.ItemPanelTask.BackgroundStyle.BorderBottomWidth = 1
        Me.ItemPanelTask.BackgroundStyle.BorderColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.BarBackground
        Me.ItemPanelTask.BackgroundStyle.BorderLeftWidth = 1
        Me.ItemPanelTask.BackgroundStyle.BorderRightWidth = 1
        Me.ItemPanelTask.BackgroundStyle.BorderTopWidth = 1
        Me.ItemPanelTask.BackgroundStyle.Class = My.Resources.Messages.licInfo2
        Me.ItemPanelTask.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ItemPanelTask.ContainerControlProcessDialogKey = True
        Me.ItemPanelTask.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ItemPanelTask.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ButtonItemNewPS1, Me.ButtonItemNewPSM})
        Me.ItemPanelTask.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.ItemPanelTask.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.ItemPanelTask.Location = New System.Drawing.Point(0, 21)
        Me.ItemPanelTask.Name = "ItemPanelTask"
        Me.ItemPanelTask.Size = New System.Drawing.Size(211, 59)
        Me.ItemPanelTask.TabIndex = 2
        Me.ItemPanelTask.Text = "ItemPanel2"
        '
        'TabControlStart
        '
        Me.TabControlStart.BackColor = System.Drawing.Color.White
        Me.TabControlStart.CanReorderTabs = False
        Me.TabControlStart.CloseButtonPosition = DevComponents.DotNetBar.eTabCloseButtonPosition.Right
        Me.TabControlStart.ColorScheme.TabBackground2 = System.Drawing.Color.White
        Me.TabControlStart.ColorScheme.TabItemBackgroundColorBlend.AddRange(New DevComponents.DotNetBar.BackgroundColorBlend() {New DevComponents.DotNetBar.BackgroundColorBlend(System.Drawing.Color.FromArgb(CType(CType(215, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(249, Byte), Integer)), 0.0!), New DevComponents.DotNetBar.BackgroundColorBlend(System.Drawing.Color.FromArgb(CType(CType(199, Byte), Integer), CType(CType(220, Byte), Integer), CType(CType(248, Byte), Integer)), 0.45!), New DevComponents.DotNetBar.BackgroundColorBlend(System.Drawing.Color.FromArgb(CType(CType(179, Byte), Integer), CType(CType(208, Byte), Integer), CType(CType(245, Byte), Integer)), 0.45!), New DevComponents.DotNetBar.BackgroundColorBlend(System.Drawing.Color.FromArgb(CType(CType(215, Byte), Integer), CType(CType(229, Byte), Integer), CType(CType(247, Byte), Integer)), 1.0!)})
        Me.TabControlStart.ColorScheme.TabItemHotBackground2 = System.Drawing.Color.White
        Me.TabControlStart.ColorScheme.TabItemHotBackgroundColorBlend.AddRange(New DevComponents.DotNetBar.BackgroundColorBlend() {New DevComponents.DotNetBar.BackgroundColorBlend(System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(253, Byte), Integer), CType(CType(235, Byte), Integer)), 0.0!), New DevComponents.DotNetBar.BackgroundColorBlend(System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(236, Byte), Integer), CType(CType(168, Byte), Integer)), 0.45!), New DevComponents.DotNetBar.BackgroundColorBlend(System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(218, Byte), Integer), CType(CType(89, Byte), Integer)), 0.45!), New DevComponents.DotNetBar.BackgroundColorBlend(System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(141, Byte), Integer)), 1.0!)})
        Me.TabControlStart.ColorScheme.TabItemHotBorder = System.Drawing.Color.White
        Me.TabControlStart.ColorScheme.TabItemSelectedBackgroundColorBlend.AddRange(New DevComponents.DotNetBar.BackgroundColorBlend() {New DevComponents.DotNetBar.BackgroundColorBlend(System.Drawing.Color.White, 0.0!), New DevComponents.DotNetBar.BackgroundColorBlend(System.Drawing.Color.FromArgb(CType(CType(253, Byte), Integer), CType(CType(253, Byte), Integer), CType(CType(254, Byte), Integer)), 0.45!), New DevComponents.DotNetBar.BackgroundColorBlend(System.Drawing.Color.FromArgb(CType(CType(253, Byte), Integer), CType(CType(253, Byte), Integer), CType(CType(254, Byte), Integer)), 0.45!), New DevComponents.DotNetBar.BackgroundColorBlend(System.Drawing.Color.FromArgb(CType(CType(253, Byte), Integer), CType(CType(253, Byte), Integer), CType(CType(254, Byte), Integer)), 1.0!)})
        Me.TabControlStart.ColorScheme.TabPanelBackground2 = System.Drawing.Color.White
        Me.TabControlStart.ColorScheme.TabPanelBorder = System.Drawing.Color.White
        Me.TabControlStart.Controls.Add(Me.TabControlPanel1)
        Me.TabControlStart.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControlStart.Location = New System.Drawing.Point(0, 0)
        Me.TabControlStart.Name = "TabControlStart"
        Me.TabControlStart.SelectedTabFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.TabControlStart.SelectedTabIndex = 1
        Me.TabControlStart.Size = New System.Drawing.Size(792, 439)
        Me.TabControlStart.Style = DevComponents.DotNetBar.eTabStripStyle.Office2007Document
        Me.TabControlStart.TabIndex = 0
        Me.TabControlStart.TabLayoutType = DevComponents.DotNetBar.eTabLayoutType.FixedWithNavigationBox
        Me.TabControlStart.Tabs.Add(Me.TabItemGetStarted)
        Me.TabControlStart.Text = "TabControl1"
        Me.TabControlStart.ThemeAware = True
        '
        'TabControlPanel1
        '
        Me.TabControlPanel1.Controls.Add(Me.UserControlHelpList1)
        Me.TabControlPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControlPanel1.Location = New System.Drawing.Point(0, 22)
        Me.TabControlPanel1.Name = "TabControlPanel1"
        Me.TabControlPanel1.Padding = New System.Windows.Forms.Padding(1)
        Me.TabControlPanel1.Size = New System.Drawing.Size(792, 417)
        Me.TabControlPanel1.Style.BackColor1.Color = System.Drawing.Color.FromArgb(CType(CType(253, Byte), Integer), CType(CType(253, Byte), Integer), CType(CType(254, Byte), Integer))
        Me.TabControlPanel1.Style.BackColor2.Color = System.Drawing.Color.White
        Me.TabControlPanel1.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.TabControlPanel1.Style.BorderColor.Color = System.Drawing.Color.White
        Me.TabControlPanel1.Style.BorderSide = CType(((DevComponents.DotNetBar.eBorderSide.Left Or DevComponents.DotNetBar.eBorderSide.Right) _
                    Or DevComponents.DotNetBar.eBorderSide.Bottom), DevComponents.DotNetBar.eBorderSide)
        Me.TabControlPanel1.Style.GradientAngle = 90
        Me.TabControlPanel1.TabIndex = 1
        Me.TabControlPanel1.TabItem = Me.TabItemGetStarted
        '
        'UserControlHelpList1
        '
        Me.UserControlHelpList1.BackColor = System.Drawing.Color.Transparent
        Me.UserControlHelpList1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.UserControlHelpList1.Location = New System.Drawing.Point(1, 1)
        Me.UserControlHelpList1.Margin = New System.Windows.Forms.Padding(4)
        Me.UserControlHelpList1.Name = "UserControlHelpList1"
        Me.UserControlHelpList1.Size = New System.Drawing.Size(790, 415)
        Me.UserControlHelpList1.TabIndex = 0
        '
        'TabItemGetStarted
        '
        Me.TabItemGetStarted.AttachedControl = Me.TabControlPanel1
        Me.TabItemGetStarted.Name = "TabItemGetStarted"
        Me.TabItemGetStarted.Text = "Get Started"
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AddToolStripMenuItem, Me.DeleteToolStripMenuItem})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(117, 48)
        '
        'AddToolStripMenuItem
        '
        Me.AddToolStripMenuItem.Name = "AddToolStripMenuItem"
        Me.AddToolStripMenuItem.Size = New System.Drawing.Size(116, 22)
        Me.AddToolStripMenuItem.Text = "Add"
        '
        'DeleteToolStripMenuItem
        '
        Me.DeleteToolStripMenuItem.Name = "DeleteToolStripMenuItem"
        Me.DeleteToolStripMenuItem.Size = New System.Drawing.Size(116, 22)
        Me.DeleteToolStripMenuItem.Text = "Delete"
        '
        'PanelEx1
        '
        Me.PanelEx1.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.PanelEx1.Controls.Add(Me.SplitContainer1)
        Me.PanelEx1.Controls.Add(Me.PictureBox1)
        Me.PanelEx1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelEx1.Location = New System.Drawing.Point(0, 0)
        Me.PanelEx1.Name = "PanelEx1"
        Me.PanelEx1.Size = New System.Drawing.Size(1007, 505)
        Me.PanelEx1.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.PanelEx1.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        Me.PanelEx1.Style.BackColor2.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground2
        Me.PanelEx1.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.PanelEx1.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.PanelEx1.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.PanelEx1.Style.GradientAngle = 90
        Me.PanelEx1.TabIndex = 0
        Me.PanelEx1.Text = "PanelEx1"
        '
        'UserControlStartPage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Transparent
        Me.Controls.Add(Me.PanelEx1)
        Me.Name = "UserControlStartPage"
        Me.Size = New System.Drawing.Size(1007, 505)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.ResumeLayout(False)
        Me.ExpandablePanel3.ResumeLayout(False)
        Me.ExpandablePanel2.ResumeLayout(False)
        Me.ExpandablePanel1.ResumeLayout(False)
        CType(Me.TabControlStart, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabControlStart.ResumeLayout(False)
        Me.TabControlPanel1.ResumeLayout(False)
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.PanelEx1.ResumeLayout(False)
        Me.PanelEx1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ButtonItemNewPS1 As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ButtonItemNewPSM As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents ExpandablePanel2 As DevComponents.DotNetBar.ExpandablePanel
    Friend WithEvents ItemPanelRecent As DevComponents.DotNetBar.ItemPanel
    Friend WithEvents ExpandablePanel1 As DevComponents.DotNetBar.ExpandablePanel
    Friend WithEvents ItemPanelTask As DevComponents.DotNetBar.ItemPanel
    Friend WithEvents TabControlStart As DevComponents.DotNetBar.TabControl
    Friend WithEvents TabControlPanel1 As DevComponents.DotNetBar.TabControlPanel
    Friend WithEvents TabItemGetStarted As DevComponents.DotNetBar.TabItem
    Friend WithEvents PanelEx1 As DevComponents.DotNetBar.PanelEx
    Friend WithEvents UserControlHelpList1 As PSP.UserControlHelpList
    Friend WithEvents ExpandablePanel3 As DevComponents.DotNetBar.ExpandablePanel
    Friend WithEvents ItemPanelNews As DevComponents.DotNetBar.ItemPanel
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents AddToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DeleteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ButtonItemAdd As DevComponents.DotNetBar.ButtonItem

End Class
