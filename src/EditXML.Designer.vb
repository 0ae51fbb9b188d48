<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class EditXML
    Inherits UserControlEditorBase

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(EditXML))
        Dim ActiproSoftware_SyntaxEditor_Document1 As ActiproSoftware.SyntaxEditor.Document = New ActiproSoftware.SyntaxEditor.Document
        Me.Start = New DevComponents.DotNetBar.RibbonBarMergeContainer
        Me.RibbonBar1 = New DevComponents.DotNetBar.RibbonBar
        Me.ButtonItemLoad = New DevComponents.DotNetBar.ButtonItem
        Me.ItemContainer2 = New DevComponents.DotNetBar.ItemContainer
        Me.ButtonItem2 = New DevComponents.DotNetBar.ButtonItem
        Me.ButtonItem7 = New DevComponents.DotNetBar.ButtonItem
        Me.ButtonItem4 = New DevComponents.DotNetBar.ButtonItem
        Me.DotNetBarManager1 = New DevComponents.DotNetBar.DotNetBarManager(Me.components)
        Me.DockSite4 = New DevComponents.DotNetBar.DockSite
        Me.BarStatus = New DevComponents.DotNetBar.Bar
        Me.PanelDockContainer3 = New DevComponents.DotNetBar.PanelDockContainer
        Me.UserControlErrorList1 = New PSP.UserControlErrorList
        Me.PanelDockContainer1 = New DevComponents.DotNetBar.PanelDockContainer
        Me.xmlDocumentOutlineTreeView = New System.Windows.Forms.TreeView
        Me.PanelDockContainer2 = New DevComponents.DotNetBar.PanelDockContainer
        Me.xsdDocumentOutlineTreeView = New System.Windows.Forms.TreeView
        Me.DockContainerItem3 = New DevComponents.DotNetBar.DockContainerItem
        Me.DockContainerItem1 = New DevComponents.DotNetBar.DockContainerItem
        Me.DockContainerItem2 = New DevComponents.DotNetBar.DockContainerItem
        Me.DockSite1 = New DevComponents.DotNetBar.DockSite
        Me.DockSite2 = New DevComponents.DotNetBar.DockSite
        Me.DockSite8 = New DevComponents.DotNetBar.DockSite
        Me.DockSite5 = New DevComponents.DotNetBar.DockSite
        Me.DockSite6 = New DevComponents.DotNetBar.DockSite
        Me.DockSite7 = New DevComponents.DotNetBar.DockSite
        Me.DockSite3 = New DevComponents.DotNetBar.DockSite
        Me.TabControl = New DevComponents.DotNetBar.TabControl
        Me.TabControlPanel1 = New DevComponents.DotNetBar.TabControlPanel
        Me.TabItem1 = New DevComponents.DotNetBar.TabItem(Me.components)
        Me.TabControlPanel2 = New DevComponents.DotNetBar.TabControlPanel
        Me.xsdEditor = New ActiproSoftware.SyntaxEditor.SyntaxEditor
        Me.TabItem2 = New DevComponents.DotNetBar.TabItem(Me.components)
        Me.DockContainerItem4 = New DevComponents.DotNetBar.DockContainerItem
        Me.PanelExitInput.SuspendLayout()
        CType(Me.Start, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Start.SuspendLayout()
        Me.DockSite4.SuspendLayout()
        CType(Me.BarStatus, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.BarStatus.SuspendLayout()
        Me.PanelDockContainer3.SuspendLayout()
        Me.PanelDockContainer1.SuspendLayout()
        Me.PanelDockContainer2.SuspendLayout()
        CType(Me.TabControl, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabControl.SuspendLayout()
        Me.TabControlPanel1.SuspendLayout()
        Me.TabControlPanel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'SyntaxEditorMain
        '
        Me.SyntaxEditorMain.DefaultContextMenuEnabled = False
        Me.SyntaxEditorMain.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.0!)
        Me.SyntaxEditorMain.IntelliPrompt.DropShadowEnabled = True
        Me.SyntaxEditorMain.IntelliPrompt.ParameterInfo.HideOnParentFormDeactivate = True
        Me.SyntaxEditorMain.LineNumberMarginFont = New System.Drawing.Font("Microsoft Sans Serif", 6.0!)
        Me.SyntaxEditorMain.LineNumberMarginVisible = False
        Me.SyntaxEditorMain.Size = New System.Drawing.Size(758, 493)
        Me.SyntaxEditorMain.WhitespaceTabsVisible = True
        Me.SyntaxEditorMain.WordWrapGlyphVisible = True
        '
        'ImageListMemberList
        '
        Me.ImageListMemberList.ImageStream = CType(resources.GetObject("ImageListMemberList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageListMemberList.Images.SetKeyName(0, "script")
        Me.ImageListMemberList.Images.SetKeyName(1, "default")
        Me.ImageListMemberList.Images.SetKeyName(2, "warn")
        Me.ImageListMemberList.Images.SetKeyName(3, "edit")
        Me.ImageListMemberList.Images.SetKeyName(4, "snippetfile")
        Me.ImageListMemberList.Images.SetKeyName(5, "warning")
        Me.ImageListMemberList.Images.SetKeyName(6, "error")
        '
        'PanelExitInput
        '
        Me.PanelExitInput.Location = New System.Drawing.Point(206, 0)
        '
        'Start
        '
        Me.Start.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.Start.Controls.Add(Me.RibbonBar1)
        Me.Start.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Start.Location = New System.Drawing.Point(26, 20)
        Me.Start.Name = "Start"
        Me.Start.RibbonTabText = "&Start"
        Me.Start.Size = New System.Drawing.Size(242, 85)
        Me.Start.Style.Class = My.Resources.Messages.txtTrial1
        Me.Start.Style.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.Start.StyleMouseDown.Class = My.Resources.Messages.txtTrial1
        Me.Start.StyleMouseDown.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.Start.StyleMouseOver.Class = My.Resources.Messages.txtTrial1
        Me.Start.StyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.Start.TabIndex = 2
        Me.Start.Visible = False
        '
        'RibbonBar1
        '
        Me.RibbonBar1.AutoOverflowEnabled = True
        Me.RibbonBar1.BackgroundMouseOverStyle.Class = My.Resources.Messages.txtTrial1
        Me.RibbonBar1.BackgroundMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.RibbonBar1.BackgroundStyle.Class = My.Resources.Messages.txtTrial1
        Me.RibbonBar1.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.RibbonBar1.ContainerControlProcessDialogKey = True
        Me.RibbonBar1.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ButtonItemLoad, Me.ItemContainer2, Me.ButtonItem4})
        Me.RibbonBar1.LicenseKey = "YOUR-DOTNETBAR-LICENSE-KEY"
        Me.RibbonBar1.Location = New System.Drawing.Point(0, 0)
        Me.RibbonBar1.Name = "RibbonBar1"
        Me.RibbonBar1.Size = New System.Drawing.Size(224, 85)
        Me.RibbonBar1.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.RibbonBar1.TabIndex = 11
        Me.RibbonBar1.Text = "XML Schema File (XSD)"
        Me.RibbonBar1.TitleStyle.Class = My.Resources.Messages.txtTrial1
        Me.RibbonBar1.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.RibbonBar1.TitleStyleMouseOver.Class = My.Resources.Messages.txtTrial1
        Me.RibbonBar1.TitleStyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'ButtonItemLoad
        '
        Me.ButtonItemLoad.CanCustomize = False
        Me.ButtonItemLoad.Image = CType(resources.GetObject("ButtonItemLoad.Image"), System.Drawing.Image)
        Me.ButtonItemLoad.ImagePosition = DevComponents.DotNetBar.eImagePosition.Right
        Me.ButtonItemLoad.KeyTips = "L"
        Me.ButtonItemLoad.Name = "ButtonItemLoad"
        Me.SuperTooltip1.SetSuperTooltip(Me.ButtonItemLoad, New DevComponents.DotNetBar.SuperTooltipInfo("Load", "You must have an Internet connection for this to work.", "Load selected W3C schema.", Nothing, My.Resources.Resources.lightbulb_on, DevComponents.DotNetBar.eTooltipColor.Yellow))
        Me.ButtonItemLoad.Text = "&Load"
        '
        'ItemContainer2
        '
        '
        '
        '
        Me.ItemContainer2.BackgroundStyle.Class = My.Resources.Messages.txtTrial1
        Me.ItemContainer2.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ItemContainer2.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.ItemContainer2.Name = "ItemContainer2"
        Me.ItemContainer2.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ButtonItem2, Me.ButtonItem7})
        Me.ItemContainer2.VerticalItemAlignment = DevComponents.DotNetBar.eVerticalItemsAlignment.Middle
        '
        'ButtonItem2
        '
        Me.ButtonItem2.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.ButtonItem2.CanCustomize = False
        Me.ButtonItem2.Image = CType(resources.GetObject("ButtonItem2.Image"), System.Drawing.Image)
        Me.ButtonItem2.KeyTips = "X"
        Me.ButtonItem2.Name = "ButtonItem2"
        Me.SuperTooltip1.SetSuperTooltip(Me.ButtonItem2, New DevComponents.DotNetBar.SuperTooltipInfo("W3C XSD Schema", "Select Load to load it.", "Select W3C XSD schema.", Nothing, My.Resources.Resources.lightbulb_on, DevComponents.DotNetBar.eTooltipColor.Yellow))
        Me.ButtonItem2.Text = "W3C XSD Schema"
        '
        'ButtonItem7
        '
        Me.ButtonItem7.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.ButtonItem7.CanCustomize = False
        Me.ButtonItem7.Image = CType(resources.GetObject("ButtonItem7.Image"), System.Drawing.Image)
        Me.ButtonItem7.KeyTips = "H"
        Me.ButtonItem7.Name = "ButtonItem7"
        Me.SuperTooltip1.SetSuperTooltip(Me.ButtonItem7, New DevComponents.DotNetBar.SuperTooltipInfo("W3C XHTML Schema", "Select Load to load it.", "Select W3C XHTML schema.", Nothing, My.Resources.Resources.lightbulb_on, DevComponents.DotNetBar.eTooltipColor.Yellow))
        Me.ButtonItem7.Text = "W3C XHTML Schema"
        '
        'ButtonItem4
        '
        Me.ButtonItem4.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.ButtonItem4.CanCustomize = False
        Me.ButtonItem4.Checked = True
        Me.ButtonItem4.Image = CType(resources.GetObject("ButtonItem4.Image"), System.Drawing.Image)
        Me.ButtonItem4.ImagePosition = DevComponents.DotNetBar.eImagePosition.Right
        Me.ButtonItem4.KeyTips = "N"
        Me.ButtonItem4.Name = "ButtonItem4"
        Me.ButtonItem4.Text = "No XSD"
        '
        'DotNetBarManager1
        '
        Me.DotNetBarManager1.AutoDispatchShortcuts.Add(DevComponents.DotNetBar.eShortcut.F1)
        Me.DotNetBarManager1.AutoDispatchShortcuts.Add(DevComponents.DotNetBar.eShortcut.CtrlF)
        Me.DotNetBarManager1.AutoDispatchShortcuts.Add(DevComponents.DotNetBar.eShortcut.CtrlH)
        Me.DotNetBarManager1.AutoDispatchShortcuts.Add(DevComponents.DotNetBar.eShortcut.CtrlN)
        Me.DotNetBarManager1.AutoDispatchShortcuts.Add(DevComponents.DotNetBar.eShortcut.CtrlP)
        Me.DotNetBarManager1.AutoDispatchShortcuts.Add(DevComponents.DotNetBar.eShortcut.CtrlO)
        Me.DotNetBarManager1.AutoDispatchShortcuts.Add(DevComponents.DotNetBar.eShortcut.CtrlShift)
        Me.DotNetBarManager1.AutoDispatchShortcuts.Add(DevComponents.DotNetBar.eShortcut.Del)
        Me.DotNetBarManager1.AutoDispatchShortcuts.Add(DevComponents.DotNetBar.eShortcut.Ins)
        Me.DotNetBarManager1.BottomDockSite = Me.DockSite4
        Me.DotNetBarManager1.EnableFullSizeDock = False
        Me.DotNetBarManager1.LeftDockSite = Me.DockSite1
        Me.DotNetBarManager1.LicenseKey = "YOUR-DOTNETBAR-LICENSE-KEY"
        Me.DotNetBarManager1.ParentForm = Nothing
        Me.DotNetBarManager1.ParentUserControl = Me
        Me.DotNetBarManager1.RightDockSite = Me.DockSite2
        Me.DotNetBarManager1.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.DotNetBarManager1.ToolbarBottomDockSite = Me.DockSite8
        Me.DotNetBarManager1.ToolbarLeftDockSite = Me.DockSite5
        Me.DotNetBarManager1.ToolbarRightDockSite = Me.DockSite6
        Me.DotNetBarManager1.ToolbarTopDockSite = Me.DockSite7
        Me.DotNetBarManager1.TopDockSite = Me.DockSite3
        '
        'DockSite4
        '
        Me.DockSite4.AccessibleRole = System.Windows.Forms.AccessibleRole.Window
        Me.DockSite4.Controls.Add(Me.BarStatus)
        Me.DockSite4.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.DockSite4.DocumentDockContainer = New DevComponents.DotNetBar.DocumentDockContainer(New DevComponents.DotNetBar.DocumentBaseContainer() {New DevComponents.DotNetBar.DocumentBarContainer(Me.BarStatus, 758, 119)})
        Me.DockSite4.Location = New System.Drawing.Point(0, 371)
        Me.DockSite4.Name = "DockSite4"
        Me.DockSite4.Size = New System.Drawing.Size(758, 122)
        Me.DockSite4.TabIndex = 7
        Me.DockSite4.TabStop = False
        '
        'BarStatus
        '
        Me.BarStatus.AccessibleDescription = "DotNetBar Bar (BarStatus)"
        Me.BarStatus.AccessibleName = "DotNetBar Bar"
        Me.BarStatus.AccessibleRole = System.Windows.Forms.AccessibleRole.ToolBar
        Me.BarStatus.AutoHide = True
        Me.BarStatus.Controls.Add(Me.PanelDockContainer3)
        Me.BarStatus.Controls.Add(Me.PanelDockContainer1)
        Me.BarStatus.Controls.Add(Me.PanelDockContainer2)
        Me.BarStatus.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BarStatus.GrabHandleStyle = DevComponents.DotNetBar.eGrabHandleStyle.Office2003
        Me.BarStatus.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.DockContainerItem3, Me.DockContainerItem1, Me.DockContainerItem2})
        Me.BarStatus.LayoutType = DevComponents.DotNetBar.eLayoutType.DockContainer
        Me.BarStatus.Location = New System.Drawing.Point(0, 3)
        Me.BarStatus.Name = "BarStatus"
        Me.BarStatus.SelectedDockTab = 0
        Me.BarStatus.Size = New System.Drawing.Size(758, 119)
        Me.BarStatus.Stretch = True
        Me.BarStatus.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.BarStatus.TabIndex = 0
        Me.BarStatus.TabStop = False
        Me.BarStatus.Text = "Error List"
        Me.BarStatus.Visible = False
        '
        'PanelDockContainer3
        '
        Me.PanelDockContainer3.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2003
        Me.PanelDockContainer3.Controls.Add(Me.UserControlErrorList1)
        Me.PanelDockContainer3.Location = New System.Drawing.Point(3, 23)
        Me.PanelDockContainer3.Name = "PanelDockContainer3"
        Me.PanelDockContainer3.Size = New System.Drawing.Size(752, 68)
        Me.PanelDockContainer3.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.PanelDockContainer3.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.DockSiteBackColor
        Me.PanelDockContainer3.Style.BackColor2.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.BarBackground
        Me.PanelDockContainer3.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.ItemPressedBorder
        Me.PanelDockContainer3.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.PanelDockContainer3.Style.GradientAngle = 90
        Me.PanelDockContainer3.TabIndex = 0
        '
        'UserControlErrorList1
        '
        Me.UserControlErrorList1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.UserControlErrorList1.ErrorOn = False
        Me.UserControlErrorList1.Location = New System.Drawing.Point(0, 0)
        Me.UserControlErrorList1.Margin = New System.Windows.Forms.Padding(0)
        Me.UserControlErrorList1.Name = "UserControlErrorList1"
        Me.UserControlErrorList1.Size = New System.Drawing.Size(752, 68)
        Me.UserControlErrorList1.TabIndex = 0
        '
        'PanelDockContainer1
        '
        Me.PanelDockContainer1.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2003
        Me.PanelDockContainer1.Controls.Add(Me.xmlDocumentOutlineTreeView)
        Me.PanelDockContainer1.Location = New System.Drawing.Point(3, 23)
        Me.PanelDockContainer1.Name = "PanelDockContainer1"
        Me.PanelDockContainer1.Size = New System.Drawing.Size(752, 68)
        Me.PanelDockContainer1.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.PanelDockContainer1.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.DockSiteBackColor
        Me.PanelDockContainer1.Style.BackColor2.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.BarBackground
        Me.PanelDockContainer1.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.ItemPressedBorder
        Me.PanelDockContainer1.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.PanelDockContainer1.Style.GradientAngle = 90
        Me.PanelDockContainer1.TabIndex = 0
        '
        'xmlDocumentOutlineTreeView
        '
        Me.xmlDocumentOutlineTreeView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.xmlDocumentOutlineTreeView.Location = New System.Drawing.Point(0, 0)
        Me.xmlDocumentOutlineTreeView.Name = "xmlDocumentOutlineTreeView"
        Me.xmlDocumentOutlineTreeView.Size = New System.Drawing.Size(752, 68)
        Me.xmlDocumentOutlineTreeView.TabIndex = 0
        '
        'PanelDockContainer2
        '
        Me.PanelDockContainer2.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2003
        Me.PanelDockContainer2.Controls.Add(Me.xsdDocumentOutlineTreeView)
        Me.PanelDockContainer2.Location = New System.Drawing.Point(3, 23)
        Me.PanelDockContainer2.Name = "PanelDockContainer2"
        Me.PanelDockContainer2.Size = New System.Drawing.Size(752, 68)
        Me.PanelDockContainer2.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.PanelDockContainer2.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.DockSiteBackColor
        Me.PanelDockContainer2.Style.BackColor2.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.BarBackground
        Me.PanelDockContainer2.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.ItemPressedBorder
        Me.PanelDockContainer2.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.PanelDockContainer2.Style.GradientAngle = 90
        Me.PanelDockContainer2.TabIndex = 2
        '
        'xsdDocumentOutlineTreeView
        '
        Me.xsdDocumentOutlineTreeView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.xsdDocumentOutlineTreeView.Location = New System.Drawing.Point(0, 0)
        Me.xsdDocumentOutlineTreeView.Name = "xsdDocumentOutlineTreeView"
        Me.xsdDocumentOutlineTreeView.Size = New System.Drawing.Size(752, 68)
        Me.xsdDocumentOutlineTreeView.TabIndex = 0
        '
        'DockContainerItem3
        '
        Me.DockContainerItem3.Control = Me.PanelDockContainer3
        Me.DockContainerItem3.Name = "DockContainerItem3"
        Me.DockContainerItem3.Text = "Error List"
        '
        'DockContainerItem1
        '
        Me.DockContainerItem1.Control = Me.PanelDockContainer1
        Me.DockContainerItem1.Name = "DockContainerItem1"
        Me.DockContainerItem1.Text = "XML"
        '
        'DockContainerItem2
        '
        Me.DockContainerItem2.Control = Me.PanelDockContainer2
        Me.DockContainerItem2.Name = "DockContainerItem2"
        Me.DockContainerItem2.Text = "XSD"
        '
        'DockSite1
        '
        Me.DockSite1.AccessibleRole = System.Windows.Forms.AccessibleRole.Window
        Me.DockSite1.Dock = System.Windows.Forms.DockStyle.Left
        Me.DockSite1.DocumentDockContainer = New DevComponents.DotNetBar.DocumentDockContainer
        Me.DockSite1.Location = New System.Drawing.Point(0, 0)
        Me.DockSite1.Name = "DockSite1"
        Me.DockSite1.Size = New System.Drawing.Size(0, 493)
        Me.DockSite1.TabIndex = 4
        Me.DockSite1.TabStop = False
        '
        'DockSite2
        '
        Me.DockSite2.AccessibleRole = System.Windows.Forms.AccessibleRole.Window
        Me.DockSite2.Dock = System.Windows.Forms.DockStyle.Right
        Me.DockSite2.DocumentDockContainer = New DevComponents.DotNetBar.DocumentDockContainer
        Me.DockSite2.Location = New System.Drawing.Point(758, 0)
        Me.DockSite2.Name = "DockSite2"
        Me.DockSite2.Size = New System.Drawing.Size(0, 493)
        Me.DockSite2.TabIndex = 5
        Me.DockSite2.TabStop = False
        '
        'DockSite8
        '
        Me.DockSite8.AccessibleRole = System.Windows.Forms.AccessibleRole.Window
        Me.DockSite8.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.DockSite8.Location = New System.Drawing.Point(0, 493)
        Me.DockSite8.Name = "DockSite8"
        Me.DockSite8.Size = New System.Drawing.Size(758, 0)
        Me.DockSite8.TabIndex = 11
        Me.DockSite8.TabStop = False
        '
        'DockSite5
        '
        Me.DockSite5.AccessibleRole = System.Windows.Forms.AccessibleRole.Window
        Me.DockSite5.Dock = System.Windows.Forms.DockStyle.Left
        Me.DockSite5.Location = New System.Drawing.Point(0, 0)
        Me.DockSite5.Name = "DockSite5"
        Me.DockSite5.Size = New System.Drawing.Size(0, 493)
        Me.DockSite5.TabIndex = 8
        Me.DockSite5.TabStop = False
        '
        'DockSite6
        '
        Me.DockSite6.AccessibleRole = System.Windows.Forms.AccessibleRole.Window
        Me.DockSite6.Dock = System.Windows.Forms.DockStyle.Right
        Me.DockSite6.Location = New System.Drawing.Point(758, 0)
        Me.DockSite6.Name = "DockSite6"
        Me.DockSite6.Size = New System.Drawing.Size(0, 493)
        Me.DockSite6.TabIndex = 9
        Me.DockSite6.TabStop = False
        '
        'DockSite7
        '
        Me.DockSite7.AccessibleRole = System.Windows.Forms.AccessibleRole.Window
        Me.DockSite7.Dock = System.Windows.Forms.DockStyle.Top
        Me.DockSite7.Location = New System.Drawing.Point(0, 0)
        Me.DockSite7.Name = "DockSite7"
        Me.DockSite7.Size = New System.Drawing.Size(758, 0)
        Me.DockSite7.TabIndex = 10
        Me.DockSite7.TabStop = False
        '
        'DockSite3
        '
        Me.DockSite3.AccessibleRole = System.Windows.Forms.AccessibleRole.Window
        Me.DockSite3.Dock = System.Windows.Forms.DockStyle.Top
        Me.DockSite3.DocumentDockContainer = New DevComponents.DotNetBar.DocumentDockContainer
        Me.DockSite3.Location = New System.Drawing.Point(0, 0)
        Me.DockSite3.Name = "DockSite3"
        Me.DockSite3.Size = New System.Drawing.Size(758, 0)
        Me.DockSite3.TabIndex = 6
        Me.DockSite3.TabStop = False
        '
        'TabControl
        '
        Me.TabControl.CanReorderTabs = True
        Me.TabControl.Controls.Add(Me.TabControlPanel1)
        Me.TabControl.Controls.Add(Me.TabControlPanel2)
        Me.TabControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControl.Location = New System.Drawing.Point(0, 0)
        Me.TabControl.Name = "TabControl"
        Me.TabControl.SelectedTabFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.TabControl.SelectedTabIndex = 0
        Me.TabControl.Size = New System.Drawing.Size(758, 371)
        Me.TabControl.Style = DevComponents.DotNetBar.eTabStripStyle.VS2005
        Me.TabControl.TabAlignment = DevComponents.DotNetBar.eTabStripAlignment.Bottom
        Me.TabControl.TabIndex = 12
        Me.TabControl.TabLayoutType = DevComponents.DotNetBar.eTabLayoutType.FixedWithNavigationBox
        Me.TabControl.Tabs.Add(Me.TabItem1)
        Me.TabControl.Tabs.Add(Me.TabItem2)
        Me.TabControl.Text = "TabControl1"
        '
        'TabControlPanel1
        '
        Me.TabControlPanel1.Controls.Add(Me.Start)
        Me.TabControlPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControlPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TabControlPanel1.Name = "TabControlPanel1"
        Me.TabControlPanel1.Padding = New System.Windows.Forms.Padding(1)
        Me.TabControlPanel1.Size = New System.Drawing.Size(758, 349)
        Me.TabControlPanel1.Style.BackColor1.Color = System.Drawing.Color.FromArgb(CType(CType(253, Byte), Integer), CType(CType(253, Byte), Integer), CType(CType(254, Byte), Integer))
        Me.TabControlPanel1.Style.BackColor2.Color = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(188, Byte), Integer), CType(CType(227, Byte), Integer))
        Me.TabControlPanel1.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.TabControlPanel1.Style.BorderColor.Color = System.Drawing.Color.FromArgb(CType(CType(146, Byte), Integer), CType(CType(165, Byte), Integer), CType(CType(199, Byte), Integer))
        Me.TabControlPanel1.Style.BorderSide = CType(((DevComponents.DotNetBar.eBorderSide.Left Or DevComponents.DotNetBar.eBorderSide.Top) _
                    Or DevComponents.DotNetBar.eBorderSide.Right), DevComponents.DotNetBar.eBorderSide)
        Me.TabControlPanel1.Style.GradientAngle = 90
        Me.TabControlPanel1.TabIndex = 1
        Me.TabControlPanel1.TabItem = Me.TabItem1
        '
        'TabItem1
        '
        Me.TabItem1.AttachedControl = Me.TabControlPanel1
        Me.TabItem1.Name = "TabItem1"
        Me.TabItem1.Text = "XML"
        '
        'TabControlPanel2
        '
        Me.TabControlPanel2.Controls.Add(Me.xsdEditor)
        Me.TabControlPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControlPanel2.Location = New System.Drawing.Point(0, 0)
        Me.TabControlPanel2.Name = "TabControlPanel2"
        Me.TabControlPanel2.Padding = New System.Windows.Forms.Padding(1)
        Me.TabControlPanel2.Size = New System.Drawing.Size(758, 349)
        Me.TabControlPanel2.Style.BackColor1.Color = System.Drawing.Color.FromArgb(CType(CType(253, Byte), Integer), CType(CType(253, Byte), Integer), CType(CType(254, Byte), Integer))
        Me.TabControlPanel2.Style.BackColor2.Color = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(188, Byte), Integer), CType(CType(227, Byte), Integer))
        Me.TabControlPanel2.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.TabControlPanel2.Style.BorderColor.Color = System.Drawing.Color.FromArgb(CType(CType(146, Byte), Integer), CType(CType(165, Byte), Integer), CType(CType(199, Byte), Integer))
        Me.TabControlPanel2.Style.BorderSide = CType(((DevComponents.DotNetBar.eBorderSide.Left Or DevComponents.DotNetBar.eBorderSide.Top) _
                    Or DevComponents.DotNetBar.eBorderSide.Right), DevComponents.DotNetBar.eBorderSide)
        Me.TabControlPanel2.Style.GradientAngle = 90
        Me.TabControlPanel2.TabIndex = 2
        Me.TabControlPanel2.TabItem = Me.TabItem2
        '
        'xsdEditor
        '
        Me.xsdEditor.Dock = System.Windows.Forms.DockStyle.Fill
        ActiproSoftware_SyntaxEditor_Document1.ReadOnly = True
        Me.xsdEditor.Document = ActiproSoftware_SyntaxEditor_Document1
        Me.xsdEditor.Location = New System.Drawing.Point(1, 1)
        Me.xsdEditor.Name = "xsdEditor"
        Me.xsdEditor.Size = New System.Drawing.Size(756, 347)
        Me.xsdEditor.TabIndex = 0
        '
        'TabItem2
        '
        Me.TabItem2.AttachedControl = Me.TabControlPanel2
        Me.TabItem2.Name = "TabItem2"
        Me.TabItem2.Text = "XSD"
        '
        'DockContainerItem4
        '
        Me.DockContainerItem4.Name = "DockContainerItem4"
        Me.DockContainerItem4.Text = "DockContainerItem4"
        '
        'EditXML
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.TabControl)
        Me.Controls.Add(Me.DockSite3)
        Me.Controls.Add(Me.DockSite4)
        Me.Controls.Add(Me.DockSite1)
        Me.Controls.Add(Me.DockSite2)
        Me.Controls.Add(Me.DockSite5)
        Me.Controls.Add(Me.DockSite6)
        Me.Controls.Add(Me.DockSite7)
        Me.Controls.Add(Me.DockSite8)
        Me.Name = "EditXML"
        Me.Size = New System.Drawing.Size(758, 493)
        Me.Controls.SetChildIndex(Me.PanelExitInput, 0)
        Me.Controls.SetChildIndex(Me.SyntaxEditorMain, 0)
        Me.Controls.SetChildIndex(Me.DockSite8, 0)
        Me.Controls.SetChildIndex(Me.DockSite7, 0)
        Me.Controls.SetChildIndex(Me.DockSite6, 0)
        Me.Controls.SetChildIndex(Me.DockSite5, 0)
        Me.Controls.SetChildIndex(Me.DockSite2, 0)
        Me.Controls.SetChildIndex(Me.DockSite1, 0)
        Me.Controls.SetChildIndex(Me.DockSite4, 0)
        Me.Controls.SetChildIndex(Me.DockSite3, 0)
        Me.Controls.SetChildIndex(Me.TabControl, 0)
        Me.PanelExitInput.ResumeLayout(False)
        Me.PanelExitInput.PerformLayout()
        CType(Me.Start, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Start.ResumeLayout(False)
        Me.DockSite4.ResumeLayout(False)
        CType(Me.BarStatus, System.ComponentModel.ISupportInitialize).EndInit()
        Me.BarStatus.ResumeLayout(False)
        Me.PanelDockContainer3.ResumeLayout(False)
        Me.PanelDockContainer1.ResumeLayout(False)
        Me.PanelDockContainer2.ResumeLayout(False)
        CType(Me.TabControl, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabControl.ResumeLayout(False)
        Me.TabControlPanel1.ResumeLayout(False)
        Me.TabControlPanel2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Start As DevComponents.DotNetBar.RibbonBarMergeContainer
    Friend WithEvents RibbonBar1 As DevComponents.DotNetBar.RibbonBar
    Friend WithEvents ButtonItemLoad As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ItemContainer2 As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents ButtonItem2 As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ButtonItem7 As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents DotNetBarManager1 As DevComponents.DotNetBar.DotNetBarManager
    Friend WithEvents DockSite4 As DevComponents.DotNetBar.DockSite
    Friend WithEvents DockSite1 As DevComponents.DotNetBar.DockSite
    Friend WithEvents DockSite2 As DevComponents.DotNetBar.DockSite
    Friend WithEvents PanelDockContainer1 As DevComponents.DotNetBar.PanelDockContainer
    Friend WithEvents xmlDocumentOutlineTreeView As System.Windows.Forms.TreeView
    Friend WithEvents DockContainerItem1 As DevComponents.DotNetBar.DockContainerItem
    Friend WithEvents DockSite3 As DevComponents.DotNetBar.DockSite
    Friend WithEvents DockSite5 As DevComponents.DotNetBar.DockSite
    Friend WithEvents DockSite6 As DevComponents.DotNetBar.DockSite
    Friend WithEvents DockSite7 As DevComponents.DotNetBar.DockSite
    Friend WithEvents DockSite8 As DevComponents.DotNetBar.DockSite
    Friend WithEvents TabControl As DevComponents.DotNetBar.TabControl
    Friend WithEvents TabControlPanel2 As DevComponents.DotNetBar.TabControlPanel
    Friend WithEvents xsdEditor As ActiproSoftware.SyntaxEditor.SyntaxEditor
    Friend WithEvents TabItem2 As DevComponents.DotNetBar.TabItem
    Friend WithEvents TabControlPanel1 As DevComponents.DotNetBar.TabControlPanel
    Friend WithEvents TabItem1 As DevComponents.DotNetBar.TabItem
    Friend WithEvents PanelDockContainer2 As DevComponents.DotNetBar.PanelDockContainer
    Friend WithEvents DockContainerItem2 As DevComponents.DotNetBar.DockContainerItem
    Friend WithEvents xsdDocumentOutlineTreeView As System.Windows.Forms.TreeView
    Friend WithEvents ButtonItem4 As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents BarStatus As DevComponents.DotNetBar.Bar
    Friend WithEvents PanelDockContainer3 As DevComponents.DotNetBar.PanelDockContainer
    Friend WithEvents DockContainerItem3 As DevComponents.DotNetBar.DockContainerItem
    Friend WithEvents DockContainerItem4 As DevComponents.DotNetBar.DockContainerItem
    Friend WithEvents UserControlErrorList1 As UserControlErrorList
End Class
