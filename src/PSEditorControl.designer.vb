Partial Class PSEditorControl
    Inherits UserControlEditorBase

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PSEditorControl))
        Me.Execution = New DevComponents.DotNetBar.RibbonBarMergeContainer
        Me.RibbonBar8 = New DevComponents.DotNetBar.RibbonBar
        Me.ButtonArgumentsNew = New DevComponents.DotNetBar.ButtonItem
        Me.ItemContainer14 = New DevComponents.DotNetBar.ItemContainer
        Me.ButtonArgumentsEdit = New DevComponents.DotNetBar.ButtonItem
        Me.ButtonArgumentsDelete = New DevComponents.DotNetBar.ButtonItem
        Me.RibbonBar1 = New DevComponents.DotNetBar.RibbonBar
        Me.ButtonItemNewBreakpoints = New DevComponents.DotNetBar.ButtonItem
        Me.ItemContainer2 = New DevComponents.DotNetBar.ItemContainer
        Me.ButtonItem2 = New DevComponents.DotNetBar.ButtonItem
        Me.ButtonItem7 = New DevComponents.DotNetBar.ButtonItem
        Me.RibbonBar3 = New DevComponents.DotNetBar.RibbonBar
        Me.ButtonItemRun = New DevComponents.DotNetBar.ButtonItem
        Me.ButtonItem10 = New DevComponents.DotNetBar.ButtonItem
        Me.ButtonItem19 = New DevComponents.DotNetBar.ButtonItem
        Me.ItemContainer1 = New DevComponents.DotNetBar.ItemContainer
        Me.ItemContainer9 = New DevComponents.DotNetBar.ItemContainer
        Me.ButtonItemContinue = New DevComponents.DotNetBar.ButtonItem
        Me.ItemContainer10 = New DevComponents.DotNetBar.ItemContainer
        Me.ButtonItemStep = New DevComponents.DotNetBar.ButtonItem
        Me.ButtonItem12 = New DevComponents.DotNetBar.ButtonItem
        Me.ItemContainer20 = New DevComponents.DotNetBar.ItemContainer
        Me.ButtonItem21 = New DevComponents.DotNetBar.ButtonItem
        Me.ButtonItem25 = New DevComponents.DotNetBar.ButtonItem
        Me.ButtonItem6 = New DevComponents.DotNetBar.ButtonItem
        Me.ItemContainer22 = New DevComponents.DotNetBar.ItemContainer
        Me.ButtonItem14 = New DevComponents.DotNetBar.ButtonItem
        Me.ButtonItem20 = New DevComponents.DotNetBar.ButtonItem
        Me.ItemContainer23 = New DevComponents.DotNetBar.ItemContainer
        Me.ButtonItem22 = New DevComponents.DotNetBar.ButtonItem
        Me.ButtonItem23 = New DevComponents.DotNetBar.ButtonItem
        Me.RibbonBar2 = New DevComponents.DotNetBar.RibbonBar
        Me.ButtonItemDebug = New DevComponents.DotNetBar.ButtonItem
        Me.ButtonItem30 = New DevComponents.DotNetBar.ButtonItem
        Me.ItemContainer3 = New DevComponents.DotNetBar.ItemContainer
        Me.RibbonBar10 = New DevComponents.DotNetBar.RibbonBar
        Me.ItemContainer8 = New DevComponents.DotNetBar.ItemContainer
        Me.ItemContainer6 = New DevComponents.DotNetBar.ItemContainer
        Me.ItemContainer7 = New DevComponents.DotNetBar.ItemContainer
        Me.ButtonItem8 = New DevComponents.DotNetBar.ButtonItem
        Me.SliderItem2 = New DevComponents.DotNetBar.SliderItem
        Me.ButtonItem24 = New DevComponents.DotNetBar.ButtonItem
        Me.ButtonItem28 = New DevComponents.DotNetBar.ButtonItem
        Me.ComboBoxEx1 = New DevComponents.DotNetBar.Controls.ComboBoxEx
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.InsertSnippetToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItemBlockComments = New System.Windows.Forms.ToolStripMenuItem
        Me.BlockCommentToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.UncommentToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItemLineIndenting = New System.Windows.Forms.ToolStripMenuItem
        Me.IncreaseLineIndentToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.DecreaseLineIndentToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.OutliningToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.CollapseAllOutliningToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ExpandAllOutliningToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.CollapseAllRegionToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ExpandAllRegionToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItemBookmarks = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItemToggleBookmark = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItemEnableAllBookmarks = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItemEnableBookmark = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItemMoveNextBookmark = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItemMovePrevBookmark = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItemClearAllBookmarks = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.CopyToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.CopyAsHTMLSourceToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.AppendButtonMenu = New System.Windows.Forms.ToolStripMenuItem
        Me.CutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.PasteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.RunSelectionToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.AllToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.SelectionToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.UpToHereToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.FromHereToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.BisHierImDebuggerAusführenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator
        Me.RunToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator
        Me.AutoformatToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.SyntaxCheckToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.DockSite4 = New DevComponents.DotNetBar.DockSite
        Me.BarStatus = New DevComponents.DotNetBar.Bar
        Me.PanelDockContainer1 = New DevComponents.DotNetBar.PanelDockContainer
        Me.UserControlErrorList1 = New PSP.UserControlErrorList
        Me.DockContainerItem1 = New DevComponents.DotNetBar.DockContainerItem
        Me.DockSite1 = New DevComponents.DotNetBar.DockSite
        Me.DockSite2 = New DevComponents.DotNetBar.DockSite
        Me.DockSite8 = New DevComponents.DotNetBar.DockSite
        Me.DockSite5 = New DevComponents.DotNetBar.DockSite
        Me.DockSite6 = New DevComponents.DotNetBar.DockSite
        Me.DockSite7 = New DevComponents.DotNetBar.DockSite
        Me.DockSite3 = New DevComponents.DotNetBar.DockSite
        Me.DotNetBarManager1 = New DevComponents.DotNetBar.DotNetBarManager(Me.components)
        Me.Codesigning = New DevComponents.DotNetBar.RibbonBarMergeContainer
        Me.RibbonBar13 = New DevComponents.DotNetBar.RibbonBar
        Me.ButtonItemSignScript = New DevComponents.DotNetBar.ButtonItem
        Me.ItemContainer5 = New DevComponents.DotNetBar.ItemContainer
        Me.ButtonItem18 = New DevComponents.DotNetBar.ButtonItem
        Me.ButtonItem26 = New DevComponents.DotNetBar.ButtonItem
        Me.ItemContainer21 = New DevComponents.DotNetBar.ItemContainer
        Me.ButtonItem27 = New DevComponents.DotNetBar.ButtonItem
        Me.ButtonItem29 = New DevComponents.DotNetBar.CheckBoxItem
        Me.PanelExitInput.SuspendLayout()
        Me.Execution.SuspendLayout()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.DockSite4.SuspendLayout()
        CType(Me.BarStatus, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.BarStatus.SuspendLayout()
        Me.PanelDockContainer1.SuspendLayout()
        Me.Codesigning.SuspendLayout()
        Me.SuspendLayout()
        '
        'SyntaxEditorMain
        '
        Me.SyntaxEditorMain.DefaultContextMenuEnabled = False
        resources.ApplyResources(Me.SyntaxEditorMain, "SyntaxEditorMain")
        Me.SyntaxEditorMain.IntelliPrompt.DropShadowEnabled = True
        Me.SyntaxEditorMain.IntelliPrompt.ParameterInfo.HideOnParentFormDeactivate = True
        Me.SyntaxEditorMain.LineNumberMarginFont = New System.Drawing.Font("Microsoft Sans Serif", 6.0!)
        Me.SyntaxEditorMain.LineNumberMarginVisible = False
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
        resources.ApplyResources(Me.PanelExitInput, "PanelExitInput")
        '
        'Execution
        '
        Me.Execution.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.Execution.Controls.Add(Me.RibbonBar8)
        Me.Execution.Controls.Add(Me.RibbonBar1)
        Me.Execution.Controls.Add(Me.RibbonBar3)
        Me.Execution.Controls.Add(Me.RibbonBar2)
        resources.ApplyResources(Me.Execution, "Execution")
        Me.Execution.Name = "Execution"
        Me.Execution.Style.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.Execution.StyleMouseDown.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.Execution.StyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'RibbonBar8
        '
        Me.RibbonBar8.AutoOverflowEnabled = True
        Me.RibbonBar8.BackgroundMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.RibbonBar8.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.RibbonBar8.ContainerControlProcessDialogKey = True
        Me.RibbonBar8.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ButtonArgumentsNew, Me.ItemContainer14})
        Me.RibbonBar8.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        resources.ApplyResources(Me.RibbonBar8, "RibbonBar8")
        Me.RibbonBar8.Name = "RibbonBar8"
        Me.RibbonBar8.ResizeOrderIndex = 3
        Me.RibbonBar8.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.RibbonBar8.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.RibbonBar8.TitleStyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'ButtonArgumentsNew
        '
        Me.ButtonArgumentsNew.CanCustomize = False
        Me.ButtonArgumentsNew.Image = My.Resources.Resources.script_input
        Me.ButtonArgumentsNew.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.ButtonArgumentsNew.KeyTips = "AN"
        Me.ButtonArgumentsNew.Name = "ButtonArgumentsNew"
        Me.SuperTooltip1.SetSuperTooltip(Me.ButtonArgumentsNew, New DevComponents.DotNetBar.SuperTooltipInfo(resources.GetString("ButtonArgumentsNew.SuperTooltip"), My.Resources.Messages.licInfo2, resources.GetString("ButtonArgumentsNew.SuperTooltip1"), CType(resources.GetObject("ButtonArgumentsNew.SuperTooltip2"), System.Drawing.Image), CType(resources.GetObject("ButtonArgumentsNew.SuperTooltip3"), System.Drawing.Image), CType(resources.GetObject("ButtonArgumentsNew.SuperTooltip4"), DevComponents.DotNetBar.eTooltipColor), CType(resources.GetObject("ButtonArgumentsNew.SuperTooltip5"), Boolean), CType(resources.GetObject("ButtonArgumentsNew.SuperTooltip6"), Boolean), CType(resources.GetObject("ButtonArgumentsNew.SuperTooltip7"), System.Drawing.Size)))
        resources.ApplyResources(Me.ButtonArgumentsNew, "ButtonArgumentsNew")
        '
        'ItemContainer14
        '
        Me.ItemContainer14.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ItemContainer14.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.ItemContainer14.Name = "ItemContainer14"
        Me.ItemContainer14.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ButtonArgumentsEdit, Me.ButtonArgumentsDelete})
        Me.ItemContainer14.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ItemContainer14.VerticalItemAlignment = DevComponents.DotNetBar.eVerticalItemsAlignment.Middle
        '
        'ButtonArgumentsEdit
        '
        Me.ButtonArgumentsEdit.CanCustomize = False
        Me.ButtonArgumentsEdit.Enabled = False
        Me.ButtonArgumentsEdit.Image = My.Resources.Resources.quickedit
        Me.ButtonArgumentsEdit.KeyTips = "AE"
        Me.ButtonArgumentsEdit.Name = "ButtonArgumentsEdit"
        Me.SuperTooltip1.SetSuperTooltip(Me.ButtonArgumentsEdit, New DevComponents.DotNetBar.SuperTooltipInfo(resources.GetString("ButtonArgumentsEdit.SuperTooltip"), My.Resources.Messages.licInfo2, resources.GetString("ButtonArgumentsEdit.SuperTooltip1"), CType(resources.GetObject("ButtonArgumentsEdit.SuperTooltip2"), System.Drawing.Image), CType(resources.GetObject("ButtonArgumentsEdit.SuperTooltip3"), System.Drawing.Image), CType(resources.GetObject("ButtonArgumentsEdit.SuperTooltip4"), DevComponents.DotNetBar.eTooltipColor), CType(resources.GetObject("ButtonArgumentsEdit.SuperTooltip5"), Boolean), CType(resources.GetObject("ButtonArgumentsEdit.SuperTooltip6"), Boolean), CType(resources.GetObject("ButtonArgumentsEdit.SuperTooltip7"), System.Drawing.Size)))
        resources.ApplyResources(Me.ButtonArgumentsEdit, "ButtonArgumentsEdit")
        '
        'ButtonArgumentsDelete
        '
        Me.ButtonArgumentsDelete.CanCustomize = False
        Me.ButtonArgumentsDelete.Enabled = False
        Me.ButtonArgumentsDelete.Image = My.Resources.Resources.delete
        Me.ButtonArgumentsDelete.KeyTips = "AD"
        Me.ButtonArgumentsDelete.Name = "ButtonArgumentsDelete"
        Me.SuperTooltip1.SetSuperTooltip(Me.ButtonArgumentsDelete, New DevComponents.DotNetBar.SuperTooltipInfo(resources.GetString("ButtonArgumentsDelete.SuperTooltip"), My.Resources.Messages.licInfo2, resources.GetString("ButtonArgumentsDelete.SuperTooltip1"), CType(resources.GetObject("ButtonArgumentsDelete.SuperTooltip2"), System.Drawing.Image), CType(resources.GetObject("ButtonArgumentsDelete.SuperTooltip3"), System.Drawing.Image), CType(resources.GetObject("ButtonArgumentsDelete.SuperTooltip4"), DevComponents.DotNetBar.eTooltipColor), CType(resources.GetObject("ButtonArgumentsDelete.SuperTooltip5"), Boolean), CType(resources.GetObject("ButtonArgumentsDelete.SuperTooltip6"), Boolean), CType(resources.GetObject("ButtonArgumentsDelete.SuperTooltip7"), System.Drawing.Size)))
        resources.ApplyResources(Me.ButtonArgumentsDelete, "ButtonArgumentsDelete")
        '
        'RibbonBar1
        '
        Me.RibbonBar1.AutoOverflowEnabled = True
        Me.RibbonBar1.BackgroundMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.RibbonBar1.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.RibbonBar1.ContainerControlProcessDialogKey = True
        Me.RibbonBar1.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ButtonItemNewBreakpoints, Me.ItemContainer2})
        Me.RibbonBar1.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        resources.ApplyResources(Me.RibbonBar1, "RibbonBar1")
        Me.RibbonBar1.Name = "RibbonBar1"
        Me.RibbonBar1.ResizeOrderIndex = 2
        Me.RibbonBar1.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.RibbonBar1.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.RibbonBar1.TitleStyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'ButtonItemNewBreakpoints
        '
        Me.ButtonItemNewBreakpoints.CanCustomize = False
        Me.ButtonItemNewBreakpoints.Enabled = True
        Me.ButtonItemNewBreakpoints.Image = My.Resources.Resources.breakpoint_new
        Me.ButtonItemNewBreakpoints.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.ButtonItemNewBreakpoints.KeyTips = "BT"
        Me.ButtonItemNewBreakpoints.Name = "ButtonItemNewBreakpoints"
        Me.ButtonItemNewBreakpoints.Shortcuts.Add(DevComponents.DotNetBar.eShortcut.F9)
        Me.SuperTooltip1.SetSuperTooltip(Me.ButtonItemNewBreakpoints, New DevComponents.DotNetBar.SuperTooltipInfo(resources.GetString("ButtonItemNewBreakpoints.SuperTooltip"), My.Resources.Messages.licInfo2, resources.GetString("ButtonItemNewBreakpoints.SuperTooltip1"), CType(resources.GetObject("ButtonItemNewBreakpoints.SuperTooltip2"), System.Drawing.Image), CType(resources.GetObject("ButtonItemNewBreakpoints.SuperTooltip3"), System.Drawing.Image), CType(resources.GetObject("ButtonItemNewBreakpoints.SuperTooltip4"), DevComponents.DotNetBar.eTooltipColor), CType(resources.GetObject("ButtonItemNewBreakpoints.SuperTooltip5"), Boolean), CType(resources.GetObject("ButtonItemNewBreakpoints.SuperTooltip6"), Boolean), CType(resources.GetObject("ButtonItemNewBreakpoints.SuperTooltip7"), System.Drawing.Size)))
        resources.ApplyResources(Me.ButtonItemNewBreakpoints, "ButtonItemNewBreakpoints")
        '
        'ItemContainer2
        '
        Me.ItemContainer2.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ItemContainer2.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.ItemContainer2.Name = "ItemContainer2"
        Me.ItemContainer2.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ButtonItem2, Me.ButtonItem7})
        Me.ItemContainer2.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ItemContainer2.VerticalItemAlignment = DevComponents.DotNetBar.eVerticalItemsAlignment.Middle
        '
        'ButtonItem2
        '
        Me.ButtonItem2.CanCustomize = False
        Me.ButtonItem2.Enabled = True
        Me.ButtonItem2.Image = My.Resources.Resources.breakpoint_delete
        Me.ButtonItem2.KeyTips = "BD"
        Me.ButtonItem2.Name = "ButtonItem2"
        Me.SuperTooltip1.SetSuperTooltip(Me.ButtonItem2, New DevComponents.DotNetBar.SuperTooltipInfo(resources.GetString("ButtonItem2.SuperTooltip"), My.Resources.Messages.licInfo2, resources.GetString("ButtonItem2.SuperTooltip1"), CType(resources.GetObject("ButtonItem2.SuperTooltip2"), System.Drawing.Image), CType(resources.GetObject("ButtonItem2.SuperTooltip3"), System.Drawing.Image), CType(resources.GetObject("ButtonItem2.SuperTooltip4"), DevComponents.DotNetBar.eTooltipColor), CType(resources.GetObject("ButtonItem2.SuperTooltip5"), Boolean), CType(resources.GetObject("ButtonItem2.SuperTooltip6"), Boolean), CType(resources.GetObject("ButtonItem2.SuperTooltip7"), System.Drawing.Size)))
        resources.ApplyResources(Me.ButtonItem2, "ButtonItem2")
        '
        'ButtonItem7
        '
        Me.ButtonItem7.CanCustomize = False
        Me.ButtonItem7.Enabled = True
        Me.ButtonItem7.Image = My.Resources.Resources.breakpoint_down
        Me.ButtonItem7.KeyTips = "BN"
        Me.ButtonItem7.Name = "ButtonItem7"
        Me.SuperTooltip1.SetSuperTooltip(Me.ButtonItem7, New DevComponents.DotNetBar.SuperTooltipInfo(resources.GetString("ButtonItem7.SuperTooltip"), My.Resources.Messages.licInfo2, resources.GetString("ButtonItem7.SuperTooltip1"), CType(resources.GetObject("ButtonItem7.SuperTooltip2"), System.Drawing.Image), CType(resources.GetObject("ButtonItem7.SuperTooltip3"), System.Drawing.Image), CType(resources.GetObject("ButtonItem7.SuperTooltip4"), DevComponents.DotNetBar.eTooltipColor), CType(resources.GetObject("ButtonItem7.SuperTooltip5"), Boolean), CType(resources.GetObject("ButtonItem7.SuperTooltip6"), Boolean), CType(resources.GetObject("ButtonItem7.SuperTooltip7"), System.Drawing.Size)))
        resources.ApplyResources(Me.ButtonItem7, "ButtonItem7")
        '
        'RibbonBar3
        '
        Me.RibbonBar3.AutoOverflowEnabled = False
        Me.RibbonBar3.BackgroundMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.RibbonBar3.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.RibbonBar3.CanCustomize = False
        Me.RibbonBar3.ContainerControlProcessDialogKey = True
        Me.RibbonBar3.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ButtonItemRun, Me.ItemContainer1, Me.ButtonItem6, Me.ItemContainer22, Me.ItemContainer23})
        Me.RibbonBar3.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        resources.ApplyResources(Me.RibbonBar3, "RibbonBar3")
        Me.RibbonBar3.Name = "RibbonBar3"
        Me.RibbonBar3.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.RibbonBar3.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.RibbonBar3.TitleStyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'ButtonItemRun
        '
        Me.ButtonItemRun.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.ButtonItemRun.CanCustomize = False
        Me.ButtonItemRun.Image = My.Resources.Resources.media_play_global_32
        Me.ButtonItemRun.ImageFixedSize = New System.Drawing.Size(24, 24)
        Me.ButtonItemRun.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.ButtonItemRun.KeyTips = "R"
        Me.ButtonItemRun.Name = "ButtonItemRun"
        Me.ButtonItemRun.Shortcuts.Add(DevComponents.DotNetBar.eShortcut.F5)
        Me.ButtonItemRun.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ButtonItem10, Me.ButtonItem19})
        Me.SuperTooltip1.SetSuperTooltip(Me.ButtonItemRun, New DevComponents.DotNetBar.SuperTooltipInfo(resources.GetString("ButtonItemRun.SuperTooltip"), My.Resources.Messages.licInfo2, resources.GetString("ButtonItemRun.SuperTooltip1"), CType(resources.GetObject("ButtonItemRun.SuperTooltip2"), System.Drawing.Image), CType(resources.GetObject("ButtonItemRun.SuperTooltip3"), System.Drawing.Image), CType(resources.GetObject("ButtonItemRun.SuperTooltip4"), DevComponents.DotNetBar.eTooltipColor), CType(resources.GetObject("ButtonItemRun.SuperTooltip5"), Boolean), CType(resources.GetObject("ButtonItemRun.SuperTooltip6"), Boolean), CType(resources.GetObject("ButtonItemRun.SuperTooltip7"), System.Drawing.Size)))
        resources.ApplyResources(Me.ButtonItemRun, "ButtonItemRun")
        '
        'ButtonItem10
        '
        Me.ButtonItem10.CanCustomize = False
        Me.ButtonItem10.Image = My.Resources.Resources.media_play_global
        Me.ButtonItem10.KeyTips = "G"
        Me.ButtonItem10.Name = "ButtonItem10"
        Me.SuperTooltip1.SetSuperTooltip(Me.ButtonItem10, New DevComponents.DotNetBar.SuperTooltipInfo(resources.GetString("ButtonItem10.SuperTooltip"), My.Resources.Messages.licInfo2, resources.GetString("ButtonItem10.SuperTooltip1"), CType(resources.GetObject("ButtonItem10.SuperTooltip2"), System.Drawing.Image), CType(resources.GetObject("ButtonItem10.SuperTooltip3"), System.Drawing.Image), CType(resources.GetObject("ButtonItem10.SuperTooltip4"), DevComponents.DotNetBar.eTooltipColor), CType(resources.GetObject("ButtonItem10.SuperTooltip5"), Boolean), CType(resources.GetObject("ButtonItem10.SuperTooltip6"), Boolean), CType(resources.GetObject("ButtonItem10.SuperTooltip7"), System.Drawing.Size)))
        resources.ApplyResources(Me.ButtonItem10, "ButtonItem10")
        '
        'ButtonItem19
        '
        Me.ButtonItem19.CanCustomize = False
        Me.ButtonItem19.Image = My.Resources.Resources.media_play
        Me.ButtonItem19.KeyTips = "I"
        Me.ButtonItem19.Name = "ButtonItem19"
        Me.SuperTooltip1.SetSuperTooltip(Me.ButtonItem19, New DevComponents.DotNetBar.SuperTooltipInfo(resources.GetString("ButtonItem19.SuperTooltip"), My.Resources.Messages.licInfo2, resources.GetString("ButtonItem19.SuperTooltip1"), CType(resources.GetObject("ButtonItem19.SuperTooltip2"), System.Drawing.Image), CType(resources.GetObject("ButtonItem19.SuperTooltip3"), System.Drawing.Image), CType(resources.GetObject("ButtonItem19.SuperTooltip4"), DevComponents.DotNetBar.eTooltipColor), CType(resources.GetObject("ButtonItem19.SuperTooltip5"), Boolean), CType(resources.GetObject("ButtonItem19.SuperTooltip6"), Boolean), CType(resources.GetObject("ButtonItem19.SuperTooltip7"), System.Drawing.Size)))
        resources.ApplyResources(Me.ButtonItem19, "ButtonItem19")
        '
        'ItemContainer1
        '
        Me.ItemContainer1.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ItemContainer1.BeginGroup = True
        Me.ItemContainer1.Name = "ItemContainer1"
        Me.ItemContainer1.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ItemContainer9, Me.ItemContainer10, Me.ItemContainer20})
        Me.ItemContainer1.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'ItemContainer9
        '
        Me.ItemContainer9.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ItemContainer9.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.ItemContainer9.Name = "ItemContainer9"
        Me.ItemContainer9.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ButtonItemContinue})
        Me.ItemContainer9.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'ButtonItemContinue
        '
        Me.ButtonItemContinue.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.ButtonItemContinue.CanCustomize = False
        Me.ButtonItemContinue.Enabled = False
        Me.ButtonItemContinue.Image = My.Resources.Resources.fwd
        Me.ButtonItemContinue.KeyTips = "EC"
        Me.ButtonItemContinue.Name = "ButtonItemContinue"
        Me.ButtonItemContinue.Shortcuts.Add(DevComponents.DotNetBar.eShortcut.F5)
        Me.SuperTooltip1.SetSuperTooltip(Me.ButtonItemContinue, New DevComponents.DotNetBar.SuperTooltipInfo(resources.GetString("ButtonItemContinue.SuperTooltip"), My.Resources.Messages.licInfo2, resources.GetString("ButtonItemContinue.SuperTooltip1"), CType(resources.GetObject("ButtonItemContinue.SuperTooltip2"), System.Drawing.Image), CType(resources.GetObject("ButtonItemContinue.SuperTooltip3"), System.Drawing.Image), CType(resources.GetObject("ButtonItemContinue.SuperTooltip4"), DevComponents.DotNetBar.eTooltipColor), CType(resources.GetObject("ButtonItemContinue.SuperTooltip5"), Boolean), CType(resources.GetObject("ButtonItemContinue.SuperTooltip6"), Boolean), CType(resources.GetObject("ButtonItemContinue.SuperTooltip7"), System.Drawing.Size)))
        resources.ApplyResources(Me.ButtonItemContinue, "ButtonItemContinue")
        '
        'ItemContainer10
        '
        Me.ItemContainer10.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ItemContainer10.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.ItemContainer10.Name = "ItemContainer10"
        Me.ItemContainer10.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ButtonItemStep, Me.ButtonItem12})
        Me.ItemContainer10.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'ButtonItemStep
        '
        Me.ButtonItemStep.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.ButtonItemStep.CanCustomize = False
        Me.ButtonItemStep.Enabled = False
        Me.ButtonItemStep.Image = CType(resources.GetObject("ButtonItemStep.Image"), System.Drawing.Image)
        Me.ButtonItemStep.KeyTips = "ES"
        Me.ButtonItemStep.Name = "ButtonItemStep"
        Me.ButtonItemStep.Shortcuts.Add(DevComponents.DotNetBar.eShortcut.F8)
        Me.SuperTooltip1.SetSuperTooltip(Me.ButtonItemStep, New DevComponents.DotNetBar.SuperTooltipInfo(resources.GetString("ButtonItemStep.SuperTooltip"), My.Resources.Messages.licInfo2, resources.GetString("ButtonItemStep.SuperTooltip1"), CType(resources.GetObject("ButtonItemStep.SuperTooltip2"), System.Drawing.Image), CType(resources.GetObject("ButtonItemStep.SuperTooltip3"), System.Drawing.Image), CType(resources.GetObject("ButtonItemStep.SuperTooltip4"), DevComponents.DotNetBar.eTooltipColor), CType(resources.GetObject("ButtonItemStep.SuperTooltip5"), Boolean), CType(resources.GetObject("ButtonItemStep.SuperTooltip6"), Boolean), CType(resources.GetObject("ButtonItemStep.SuperTooltip7"), System.Drawing.Size)))
        resources.ApplyResources(Me.ButtonItemStep, "ButtonItemStep")
        '
        'ButtonItem12
        '
        Me.ButtonItem12.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.ButtonItem12.CanCustomize = False
        Me.ButtonItem12.Enabled = False
        Me.ButtonItem12.Image = CType(resources.GetObject("ButtonItem12.Image"), System.Drawing.Image)
        Me.ButtonItem12.KeyTips = "EO"
        Me.ButtonItem12.Name = "ButtonItem12"
        Me.ButtonItem12.Shortcuts.Add(DevComponents.DotNetBar.eShortcut.CtrlShiftF8)
        Me.SuperTooltip1.SetSuperTooltip(Me.ButtonItem12, New DevComponents.DotNetBar.SuperTooltipInfo(resources.GetString("ButtonItem12.SuperTooltip"), My.Resources.Messages.licInfo2, resources.GetString("ButtonItem12.SuperTooltip1"), CType(resources.GetObject("ButtonItem12.SuperTooltip2"), System.Drawing.Image), CType(resources.GetObject("ButtonItem12.SuperTooltip3"), System.Drawing.Image), CType(resources.GetObject("ButtonItem12.SuperTooltip4"), DevComponents.DotNetBar.eTooltipColor), CType(resources.GetObject("ButtonItem12.SuperTooltip5"), Boolean), CType(resources.GetObject("ButtonItem12.SuperTooltip6"), Boolean), CType(resources.GetObject("ButtonItem12.SuperTooltip7"), System.Drawing.Size)))
        resources.ApplyResources(Me.ButtonItem12, "ButtonItem12")
        '
        'ItemContainer20
        '
        Me.ItemContainer20.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ItemContainer20.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.ItemContainer20.Name = "ItemContainer20"
        Me.ItemContainer20.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ButtonItem21, Me.ButtonItem25})
        Me.ItemContainer20.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'ButtonItem21
        '
        Me.ButtonItem21.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.ButtonItem21.CanCustomize = False
        Me.ButtonItem21.Enabled = False
        Me.ButtonItem21.Image = CType(resources.GetObject("ButtonItem21.Image"), System.Drawing.Image)
        Me.ButtonItem21.KeyTips = "EV"
        Me.ButtonItem21.Name = "ButtonItem21"
        Me.ButtonItem21.Shortcuts.Add(DevComponents.DotNetBar.eShortcut.ShiftF8)
        Me.SuperTooltip1.SetSuperTooltip(Me.ButtonItem21, New DevComponents.DotNetBar.SuperTooltipInfo(resources.GetString("ButtonItem21.SuperTooltip"), My.Resources.Messages.licInfo2, resources.GetString("ButtonItem21.SuperTooltip1"), CType(resources.GetObject("ButtonItem21.SuperTooltip2"), System.Drawing.Image), CType(resources.GetObject("ButtonItem21.SuperTooltip3"), System.Drawing.Image), CType(resources.GetObject("ButtonItem21.SuperTooltip4"), DevComponents.DotNetBar.eTooltipColor), CType(resources.GetObject("ButtonItem21.SuperTooltip5"), Boolean), CType(resources.GetObject("ButtonItem21.SuperTooltip6"), Boolean), CType(resources.GetObject("ButtonItem21.SuperTooltip7"), System.Drawing.Size)))
        resources.ApplyResources(Me.ButtonItem21, "ButtonItem21")
        '
        'ButtonItem25
        '
        Me.ButtonItem25.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.ButtonItem25.CanCustomize = False
        Me.ButtonItem25.Image = CType(resources.GetObject("ButtonItem25.Image"), System.Drawing.Image)
        Me.ButtonItem25.KeyTips = "ET"
        Me.ButtonItem25.Name = "ButtonItem25"
        Me.SuperTooltip1.SetSuperTooltip(Me.ButtonItem25, New DevComponents.DotNetBar.SuperTooltipInfo(resources.GetString("ButtonItem25.SuperTooltip"), My.Resources.Messages.licInfo2, resources.GetString("ButtonItem25.SuperTooltip1"), CType(resources.GetObject("ButtonItem25.SuperTooltip2"), System.Drawing.Image), CType(resources.GetObject("ButtonItem25.SuperTooltip3"), System.Drawing.Image), CType(resources.GetObject("ButtonItem25.SuperTooltip4"), DevComponents.DotNetBar.eTooltipColor), CType(resources.GetObject("ButtonItem25.SuperTooltip5"), Boolean), CType(resources.GetObject("ButtonItem25.SuperTooltip6"), Boolean), CType(resources.GetObject("ButtonItem25.SuperTooltip7"), System.Drawing.Size)))
        resources.ApplyResources(Me.ButtonItem25, "ButtonItem25")
        '
        'ButtonItem6
        '
        Me.ButtonItem6.CanCustomize = False
        Me.ButtonItem6.Enabled = False
        Me.ButtonItem6.Image = My.Resources.Resources.media_stop_32
        Me.ButtonItem6.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.ButtonItem6.KeyTips = "EX"
        Me.ButtonItem6.Name = "ButtonItem6"
        Me.ButtonItem6.Shortcuts.Add(DevComponents.DotNetBar.eShortcut.F10)
        Me.SuperTooltip1.SetSuperTooltip(Me.ButtonItem6, New DevComponents.DotNetBar.SuperTooltipInfo(resources.GetString("ButtonItem6.SuperTooltip"), My.Resources.Messages.licInfo2, resources.GetString("ButtonItem6.SuperTooltip1"), CType(resources.GetObject("ButtonItem6.SuperTooltip2"), System.Drawing.Image), CType(resources.GetObject("ButtonItem6.SuperTooltip3"), System.Drawing.Image), CType(resources.GetObject("ButtonItem6.SuperTooltip4"), DevComponents.DotNetBar.eTooltipColor), CType(resources.GetObject("ButtonItem6.SuperTooltip5"), Boolean), CType(resources.GetObject("ButtonItem6.SuperTooltip6"), Boolean), CType(resources.GetObject("ButtonItem6.SuperTooltip7"), System.Drawing.Size)))
        resources.ApplyResources(Me.ButtonItem6, "ButtonItem6")
        '
        'ItemContainer22
        '
        Me.ItemContainer22.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ItemContainer22.BeginGroup = True
        Me.ItemContainer22.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.ItemContainer22.Name = "ItemContainer22"
        Me.ItemContainer22.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ButtonItem14, Me.ButtonItem20})
        Me.ItemContainer22.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'ButtonItem14
        '
        Me.ButtonItem14.CanCustomize = False
        Me.ButtonItem14.Image = My.Resources.Resources.comment1
        Me.ButtonItem14.KeyTips = "CA"
        Me.ButtonItem14.Name = "ButtonItem14"
        Me.SuperTooltip1.SetSuperTooltip(Me.ButtonItem14, New DevComponents.DotNetBar.SuperTooltipInfo(resources.GetString("ButtonItem14.SuperTooltip"), My.Resources.Messages.licInfo2, resources.GetString("ButtonItem14.SuperTooltip1"), CType(resources.GetObject("ButtonItem14.SuperTooltip2"), System.Drawing.Image), CType(resources.GetObject("ButtonItem14.SuperTooltip3"), System.Drawing.Image), CType(resources.GetObject("ButtonItem14.SuperTooltip4"), DevComponents.DotNetBar.eTooltipColor), CType(resources.GetObject("ButtonItem14.SuperTooltip5"), Boolean), CType(resources.GetObject("ButtonItem14.SuperTooltip6"), Boolean), CType(resources.GetObject("ButtonItem14.SuperTooltip7"), System.Drawing.Size)))
        resources.ApplyResources(Me.ButtonItem14, "ButtonItem14")
        '
        'ButtonItem20
        '
        Me.ButtonItem20.CanCustomize = False
        Me.ButtonItem20.Image = My.Resources.Resources.comment2
        Me.ButtonItem20.KeyTips = "CR"
        Me.ButtonItem20.Name = "ButtonItem20"
        Me.SuperTooltip1.SetSuperTooltip(Me.ButtonItem20, New DevComponents.DotNetBar.SuperTooltipInfo(resources.GetString("ButtonItem20.SuperTooltip"), My.Resources.Messages.licInfo2, resources.GetString("ButtonItem20.SuperTooltip1"), CType(resources.GetObject("ButtonItem20.SuperTooltip2"), System.Drawing.Image), CType(resources.GetObject("ButtonItem20.SuperTooltip3"), System.Drawing.Image), CType(resources.GetObject("ButtonItem20.SuperTooltip4"), DevComponents.DotNetBar.eTooltipColor), CType(resources.GetObject("ButtonItem20.SuperTooltip5"), Boolean), CType(resources.GetObject("ButtonItem20.SuperTooltip6"), Boolean), CType(resources.GetObject("ButtonItem20.SuperTooltip7"), System.Drawing.Size)))
        resources.ApplyResources(Me.ButtonItem20, "ButtonItem20")
        '
        'ItemContainer23
        '
        Me.ItemContainer23.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ItemContainer23.BeginGroup = True
        Me.ItemContainer23.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.ItemContainer23.Name = "ItemContainer23"
        Me.ItemContainer23.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ButtonItem22, Me.ButtonItem23})
        Me.ItemContainer23.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'ButtonItem22
        '
        Me.ButtonItem22.CanCustomize = False
        Me.ButtonItem22.Image = My.Resources.Resources.text_indent
        Me.ButtonItem22.KeyTips = "LI"
        Me.ButtonItem22.Name = "ButtonItem22"
        Me.SuperTooltip1.SetSuperTooltip(Me.ButtonItem22, New DevComponents.DotNetBar.SuperTooltipInfo(resources.GetString("ButtonItem22.SuperTooltip"), My.Resources.Messages.licInfo2, resources.GetString("ButtonItem22.SuperTooltip1"), CType(resources.GetObject("ButtonItem22.SuperTooltip2"), System.Drawing.Image), CType(resources.GetObject("ButtonItem22.SuperTooltip3"), System.Drawing.Image), CType(resources.GetObject("ButtonItem22.SuperTooltip4"), DevComponents.DotNetBar.eTooltipColor), CType(resources.GetObject("ButtonItem22.SuperTooltip5"), Boolean), CType(resources.GetObject("ButtonItem22.SuperTooltip6"), Boolean), CType(resources.GetObject("ButtonItem22.SuperTooltip7"), System.Drawing.Size)))
        resources.ApplyResources(Me.ButtonItem22, "ButtonItem22")
        '
        'ButtonItem23
        '
        Me.ButtonItem23.CanCustomize = False
        Me.ButtonItem23.Image = My.Resources.Resources.text_unindent
        Me.ButtonItem23.KeyTips = "LD"
        Me.ButtonItem23.Name = "ButtonItem23"
        Me.SuperTooltip1.SetSuperTooltip(Me.ButtonItem23, New DevComponents.DotNetBar.SuperTooltipInfo(resources.GetString("ButtonItem23.SuperTooltip"), My.Resources.Messages.licInfo2, resources.GetString("ButtonItem23.SuperTooltip1"), CType(resources.GetObject("ButtonItem23.SuperTooltip2"), System.Drawing.Image), CType(resources.GetObject("ButtonItem23.SuperTooltip3"), System.Drawing.Image), CType(resources.GetObject("ButtonItem23.SuperTooltip4"), DevComponents.DotNetBar.eTooltipColor), CType(resources.GetObject("ButtonItem23.SuperTooltip5"), Boolean), CType(resources.GetObject("ButtonItem23.SuperTooltip6"), Boolean), CType(resources.GetObject("ButtonItem23.SuperTooltip7"), System.Drawing.Size)))
        resources.ApplyResources(Me.ButtonItem23, "ButtonItem23")
        '
        'RibbonBar2
        '
        Me.RibbonBar2.AutoOverflowEnabled = True
        Me.RibbonBar2.BackgroundMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.RibbonBar2.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.RibbonBar2.ContainerControlProcessDialogKey = True
        Me.RibbonBar2.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ButtonItemDebug, Me.ButtonItem30, Me.ItemContainer3})
        Me.RibbonBar2.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        resources.ApplyResources(Me.RibbonBar2, "RibbonBar2")
        Me.RibbonBar2.Name = "RibbonBar2"
        Me.RibbonBar2.ResizeOrderIndex = 5
        Me.RibbonBar2.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.RibbonBar2.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.RibbonBar2.TitleStyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'ButtonItemDebug
        '
        Me.ButtonItemDebug.AutoCheckOnClick = True
        Me.ButtonItemDebug.Checked = True
        Me.ButtonItemDebug.CanCustomize = False
        Me.ButtonItemDebug.Image = My.Resources.Resources.debug_singlestep
        Me.ButtonItemDebug.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.ButtonItemDebug.KeyTips = "DD"
        Me.ButtonItemDebug.Name = "ButtonItemDebug"
        Me.ButtonItemDebug.Shortcuts.Add(DevComponents.DotNetBar.eShortcut.CtrlD)
        Me.SuperTooltip1.SetSuperTooltip(Me.ButtonItemDebug, New DevComponents.DotNetBar.SuperTooltipInfo(resources.GetString("ButtonItemDebug.SuperTooltip"), resources.GetString("ButtonItemDebug.SuperTooltip1"), resources.GetString("ButtonItemDebug.SuperTooltip2"), CType(resources.GetObject("ButtonItemDebug.SuperTooltip3"), System.Drawing.Image), My.Resources.Resources.lightbulb_on, CType(resources.GetObject("ButtonItemDebug.SuperTooltip4"), DevComponents.DotNetBar.eTooltipColor)))
        resources.ApplyResources(Me.ButtonItemDebug, "ButtonItemDebug")
        '
        'ButtonItem30
        '
        Me.ButtonItem30.CanCustomize = False
        Me.ButtonItem30.Image = My.Resources.Resources.options_32
        Me.ButtonItem30.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.ButtonItem30.KeyTips = "DO"
        Me.ButtonItem30.Name = "ButtonItem30"
        Me.ButtonItem30.SubItemsExpandWidth = 14
        Me.SuperTooltip1.SetSuperTooltip(Me.ButtonItem30, New DevComponents.DotNetBar.SuperTooltipInfo(resources.GetString("ButtonItem30.SuperTooltip"), My.Resources.Messages.licInfo2, resources.GetString("ButtonItem30.SuperTooltip1"), CType(resources.GetObject("ButtonItem30.SuperTooltip2"), System.Drawing.Image), CType(resources.GetObject("ButtonItem30.SuperTooltip3"), System.Drawing.Image), CType(resources.GetObject("ButtonItem30.SuperTooltip4"), DevComponents.DotNetBar.eTooltipColor), CType(resources.GetObject("ButtonItem30.SuperTooltip5"), Boolean), CType(resources.GetObject("ButtonItem30.SuperTooltip6"), Boolean), CType(resources.GetObject("ButtonItem30.SuperTooltip7"), System.Drawing.Size)))
        resources.ApplyResources(Me.ButtonItem30, "ButtonItem30")
        '
        'ItemContainer3
        '
        Me.ItemContainer3.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ItemContainer3.BeginGroup = True
        Me.ItemContainer3.ItemSpacing = 4
        Me.ItemContainer3.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.ItemContainer3.Name = "ItemContainer3"
        Me.ItemContainer3.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'RibbonBar10
        '
        Me.RibbonBar10.AutoOverflowEnabled = True
        Me.RibbonBar10.BackgroundMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.RibbonBar10.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.RibbonBar10.ContainerControlProcessDialogKey = True
        Me.RibbonBar10.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ItemContainer8, Me.ButtonItem24})
        Me.RibbonBar10.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        resources.ApplyResources(Me.RibbonBar10, "RibbonBar10")
        Me.RibbonBar10.Name = "RibbonBar10"
        Me.RibbonBar10.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.RibbonBar10.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.RibbonBar10.TitleStyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'ItemContainer8
        '
        Me.ItemContainer8.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ItemContainer8.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.ItemContainer8.Name = "ItemContainer8"
        Me.ItemContainer8.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ItemContainer6})
        Me.ItemContainer8.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'ItemContainer6
        '
        Me.ItemContainer6.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ItemContainer6.Name = "ItemContainer6"
        Me.ItemContainer6.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ItemContainer7, Me.SliderItem2})
        Me.ItemContainer6.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'ItemContainer7
        '
        Me.ItemContainer7.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ItemContainer7.Name = "ItemContainer7"
        Me.ItemContainer7.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ButtonItem8})
        Me.ItemContainer7.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'ButtonItem8
        '
        Me.ButtonItem8.Checked = True
        Me.ButtonItem8.Name = "ButtonItem8"
        resources.ApplyResources(Me.ButtonItem8, "ButtonItem8")
        '
        'SliderItem2
        '
        Me.SliderItem2.LabelVisible = False
        Me.SliderItem2.Maximum = 1000
        Me.SliderItem2.Name = "SliderItem2"
        Me.SliderItem2.Value = 500
        '
        'ButtonItem24
        '
        Me.ButtonItem24.Image = CType(resources.GetObject("ButtonItem24.Image"), System.Drawing.Image)
        Me.ButtonItem24.Name = "ButtonItem24"
        Me.ButtonItem24.Shortcuts.Add(DevComponents.DotNetBar.eShortcut.F9)
        resources.ApplyResources(Me.ButtonItem24, "ButtonItem24")
        '
        'ButtonItem28
        '
        Me.ButtonItem28.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.ButtonItem28.Enabled = False
        Me.ButtonItem28.Image = CType(resources.GetObject("ButtonItem28.Image"), System.Drawing.Image)
        Me.ButtonItem28.Name = "ButtonItem28"
        resources.ApplyResources(Me.ButtonItem28, "ButtonItem28")
        '
        'ComboBoxEx1
        '
        Me.ComboBoxEx1.DisplayMember = "Text"
        resources.ApplyResources(Me.ComboBoxEx1, "ComboBoxEx1")
        Me.ComboBoxEx1.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.ComboBoxEx1.FormattingEnabled = True
        Me.ComboBoxEx1.Name = "ComboBoxEx1"
        Me.ComboBoxEx1.Style = DevComponents.DotNetBar.eDotNetBarStyle.VS2005
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.InsertSnippetToolStripMenuItem, Me.ToolStripMenuItemBlockComments, Me.ToolStripMenuItemLineIndenting, Me.OutliningToolStripMenuItem, Me.ToolStripMenuItemBookmarks, Me.ToolStripSeparator1, Me.CopyToolStripMenuItem, Me.CopyAsHTMLSourceToolStripMenuItem, Me.AppendButtonMenu, Me.CutToolStripMenuItem, Me.PasteToolStripMenuItem, Me.ToolStripSeparator2, Me.RunSelectionToolStripMenuItem, Me.BisHierImDebuggerAusführenToolStripMenuItem, Me.ToolStripSeparator4, Me.RunToolStripMenuItem, Me.ToolStripSeparator3, Me.AutoformatToolStripMenuItem, Me.SyntaxCheckToolStripMenuItem})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        resources.ApplyResources(Me.ContextMenuStrip1, "ContextMenuStrip1")
        '
        'InsertSnippetToolStripMenuItem
        '
        resources.ApplyResources(Me.InsertSnippetToolStripMenuItem, "InsertSnippetToolStripMenuItem")
        Me.InsertSnippetToolStripMenuItem.Name = "InsertSnippetToolStripMenuItem"
        '
        'ToolStripMenuItemBlockComments
        '
        Me.ToolStripMenuItemBlockComments.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.BlockCommentToolStripMenuItem, Me.UncommentToolStripMenuItem})
        Me.ToolStripMenuItemBlockComments.Name = "ToolStripMenuItemBlockComments"
        resources.ApplyResources(Me.ToolStripMenuItemBlockComments, "ToolStripMenuItemBlockComments")
        '
        'BlockCommentToolStripMenuItem
        '
        Me.BlockCommentToolStripMenuItem.Image = My.Resources.Resources.comment1
        Me.BlockCommentToolStripMenuItem.Name = "BlockCommentToolStripMenuItem"
        resources.ApplyResources(Me.BlockCommentToolStripMenuItem, "BlockCommentToolStripMenuItem")
        '
        'UncommentToolStripMenuItem
        '
        Me.UncommentToolStripMenuItem.Image = My.Resources.Resources.comment2
        Me.UncommentToolStripMenuItem.Name = "UncommentToolStripMenuItem"
        resources.ApplyResources(Me.UncommentToolStripMenuItem, "UncommentToolStripMenuItem")
        '
        'ToolStripMenuItemLineIndenting
        '
        Me.ToolStripMenuItemLineIndenting.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.IncreaseLineIndentToolStripMenuItem, Me.DecreaseLineIndentToolStripMenuItem})
        Me.ToolStripMenuItemLineIndenting.Name = "ToolStripMenuItemLineIndenting"
        resources.ApplyResources(Me.ToolStripMenuItemLineIndenting, "ToolStripMenuItemLineIndenting")
        '
        'IncreaseLineIndentToolStripMenuItem
        '
        Me.IncreaseLineIndentToolStripMenuItem.Image = My.Resources.Resources.text_indent
        Me.IncreaseLineIndentToolStripMenuItem.Name = "IncreaseLineIndentToolStripMenuItem"
        resources.ApplyResources(Me.IncreaseLineIndentToolStripMenuItem, "IncreaseLineIndentToolStripMenuItem")
        '
        'DecreaseLineIndentToolStripMenuItem
        '
        Me.DecreaseLineIndentToolStripMenuItem.Image = My.Resources.Resources.text_unindent
        Me.DecreaseLineIndentToolStripMenuItem.Name = "DecreaseLineIndentToolStripMenuItem"
        resources.ApplyResources(Me.DecreaseLineIndentToolStripMenuItem, "DecreaseLineIndentToolStripMenuItem")
        '
        'OutliningToolStripMenuItem
        '
        Me.OutliningToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CollapseAllOutliningToolStripMenuItem, Me.ExpandAllOutliningToolStripMenuItem, Me.CollapseAllRegionToolStripMenuItem, Me.ExpandAllRegionToolStripMenuItem})
        Me.OutliningToolStripMenuItem.Name = "OutliningToolStripMenuItem"
        resources.ApplyResources(Me.OutliningToolStripMenuItem, "OutliningToolStripMenuItem")
        '
        'CollapseAllOutliningToolStripMenuItem
        '
        Me.CollapseAllOutliningToolStripMenuItem.Name = "CollapseAllOutliningToolStripMenuItem"
        resources.ApplyResources(Me.CollapseAllOutliningToolStripMenuItem, "CollapseAllOutliningToolStripMenuItem")
        '
        'ExpandAllOutliningToolStripMenuItem
        '
        resources.ApplyResources(Me.ExpandAllOutliningToolStripMenuItem, "ExpandAllOutliningToolStripMenuItem")
        Me.ExpandAllOutliningToolStripMenuItem.Name = "ExpandAllOutliningToolStripMenuItem"
        '
        'CollapseAllRegionToolStripMenuItem
        '
        Me.CollapseAllRegionToolStripMenuItem.Name = "CollapseAllRegionToolStripMenuItem"
        resources.ApplyResources(Me.CollapseAllRegionToolStripMenuItem, "CollapseAllRegionToolStripMenuItem")
        '
        'ExpandAllRegionToolStripMenuItem
        '
        resources.ApplyResources(Me.ExpandAllRegionToolStripMenuItem, "ExpandAllRegionToolStripMenuItem")
        Me.ExpandAllRegionToolStripMenuItem.Name = "ExpandAllRegionToolStripMenuItem"
        '
        'ToolStripMenuItemBookmarks
        '
        Me.ToolStripMenuItemBookmarks.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItemToggleBookmark, Me.ToolStripMenuItemEnableAllBookmarks, Me.ToolStripMenuItemEnableBookmark, Me.ToolStripMenuItemMoveNextBookmark, Me.ToolStripMenuItemMovePrevBookmark, Me.ToolStripMenuItemClearAllBookmarks})
        Me.ToolStripMenuItemBookmarks.Name = "ToolStripMenuItemBookmarks"
        resources.ApplyResources(Me.ToolStripMenuItemBookmarks, "ToolStripMenuItemBookmarks")
        '
        'ToolStripMenuItemToggleBookmark
        '
        Me.ToolStripMenuItemToggleBookmark.Image = My.Resources.Resources.bookmark_toogle
        Me.ToolStripMenuItemToggleBookmark.Name = "ToolStripMenuItemToggleBookmark"
        resources.ApplyResources(Me.ToolStripMenuItemToggleBookmark, "ToolStripMenuItemToggleBookmark")
        '
        'ToolStripMenuItemEnableAllBookmarks
        '
        Me.ToolStripMenuItemEnableAllBookmarks.Image = My.Resources.Resources.bookmark_enable
        Me.ToolStripMenuItemEnableAllBookmarks.Name = "ToolStripMenuItemEnableAllBookmarks"
        resources.ApplyResources(Me.ToolStripMenuItemEnableAllBookmarks, "ToolStripMenuItemEnableAllBookmarks")
        '
        'ToolStripMenuItemEnableBookmark
        '
        Me.ToolStripMenuItemEnableBookmark.Image = My.Resources.Resources.bookmark_enable
        Me.ToolStripMenuItemEnableBookmark.Name = "ToolStripMenuItemEnableBookmark"
        resources.ApplyResources(Me.ToolStripMenuItemEnableBookmark, "ToolStripMenuItemEnableBookmark")
        '
        'ToolStripMenuItemMoveNextBookmark
        '
        Me.ToolStripMenuItemMoveNextBookmark.Image = My.Resources.Resources.bookmark_next
        Me.ToolStripMenuItemMoveNextBookmark.Name = "ToolStripMenuItemMoveNextBookmark"
        resources.ApplyResources(Me.ToolStripMenuItemMoveNextBookmark, "ToolStripMenuItemMoveNextBookmark")
        '
        'ToolStripMenuItemMovePrevBookmark
        '
        Me.ToolStripMenuItemMovePrevBookmark.Image = My.Resources.Resources.bookmark_prev
        Me.ToolStripMenuItemMovePrevBookmark.Name = "ToolStripMenuItemMovePrevBookmark"
        resources.ApplyResources(Me.ToolStripMenuItemMovePrevBookmark, "ToolStripMenuItemMovePrevBookmark")
        '
        'ToolStripMenuItemClearAllBookmarks
        '
        Me.ToolStripMenuItemClearAllBookmarks.Image = My.Resources.Resources.bookmark_clear
        Me.ToolStripMenuItemClearAllBookmarks.Name = "ToolStripMenuItemClearAllBookmarks"
        resources.ApplyResources(Me.ToolStripMenuItemClearAllBookmarks, "ToolStripMenuItemClearAllBookmarks")
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        resources.ApplyResources(Me.ToolStripSeparator1, "ToolStripSeparator1")
        '
        'CopyToolStripMenuItem
        '
        resources.ApplyResources(Me.CopyToolStripMenuItem, "CopyToolStripMenuItem")
        Me.CopyToolStripMenuItem.Name = "CopyToolStripMenuItem"
        '
        'CopyAsHTMLSourceToolStripMenuItem
        '
        Me.CopyAsHTMLSourceToolStripMenuItem.Name = "CopyAsHTMLSourceToolStripMenuItem"
        resources.ApplyResources(Me.CopyAsHTMLSourceToolStripMenuItem, "CopyAsHTMLSourceToolStripMenuItem")
        '
        'AppendButtonMenu
        '
        Me.AppendButtonMenu.Name = "AppendButtonMenu"
        resources.ApplyResources(Me.AppendButtonMenu, "AppendButtonMenu")
        '
        'CutToolStripMenuItem
        '
        resources.ApplyResources(Me.CutToolStripMenuItem, "CutToolStripMenuItem")
        Me.CutToolStripMenuItem.Name = "CutToolStripMenuItem"
        '
        'PasteToolStripMenuItem
        '
        resources.ApplyResources(Me.PasteToolStripMenuItem, "PasteToolStripMenuItem")
        Me.PasteToolStripMenuItem.Name = "PasteToolStripMenuItem"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        resources.ApplyResources(Me.ToolStripSeparator2, "ToolStripSeparator2")
        '
        'RunSelectionToolStripMenuItem
        '
        Me.RunSelectionToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AllToolStripMenuItem, Me.SelectionToolStripMenuItem, Me.UpToHereToolStripMenuItem, Me.FromHereToolStripMenuItem})
        resources.ApplyResources(Me.RunSelectionToolStripMenuItem, "RunSelectionToolStripMenuItem")
        Me.RunSelectionToolStripMenuItem.Name = "RunSelectionToolStripMenuItem"
        '
        'AllToolStripMenuItem
        '
        Me.AllToolStripMenuItem.Name = "AllToolStripMenuItem"
        resources.ApplyResources(Me.AllToolStripMenuItem, "AllToolStripMenuItem")
        '
        'SelectionToolStripMenuItem
        '
        resources.ApplyResources(Me.SelectionToolStripMenuItem, "SelectionToolStripMenuItem")
        Me.SelectionToolStripMenuItem.Name = "SelectionToolStripMenuItem"
        '
        'UpToHereToolStripMenuItem
        '
        resources.ApplyResources(Me.UpToHereToolStripMenuItem, "UpToHereToolStripMenuItem")
        Me.UpToHereToolStripMenuItem.Name = "UpToHereToolStripMenuItem"
        '
        'FromHereToolStripMenuItem
        '
        resources.ApplyResources(Me.FromHereToolStripMenuItem, "FromHereToolStripMenuItem")
        Me.FromHereToolStripMenuItem.Name = "FromHereToolStripMenuItem"
        '
        'BisHierImDebuggerAusführenToolStripMenuItem
        '
        resources.ApplyResources(Me.BisHierImDebuggerAusführenToolStripMenuItem, "BisHierImDebuggerAusführenToolStripMenuItem")
        Me.BisHierImDebuggerAusführenToolStripMenuItem.Name = "BisHierImDebuggerAusführenToolStripMenuItem"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        resources.ApplyResources(Me.ToolStripSeparator4, "ToolStripSeparator4")
        '
        'RunToolStripMenuItem
        '
        resources.ApplyResources(Me.RunToolStripMenuItem, "RunToolStripMenuItem")
        Me.RunToolStripMenuItem.Name = "RunToolStripMenuItem"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        resources.ApplyResources(Me.ToolStripSeparator3, "ToolStripSeparator3")
        '
        'AutoformatToolStripMenuItem
        '
        resources.ApplyResources(Me.AutoformatToolStripMenuItem, "AutoformatToolStripMenuItem")
        Me.AutoformatToolStripMenuItem.Name = "AutoformatToolStripMenuItem"
        '
        'SyntaxCheckToolStripMenuItem
        '
        Me.SyntaxCheckToolStripMenuItem.CheckOnClick = True
        Me.SyntaxCheckToolStripMenuItem.Name = "SyntaxCheckToolStripMenuItem"
        resources.ApplyResources(Me.SyntaxCheckToolStripMenuItem, "SyntaxCheckToolStripMenuItem")
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.White
        Me.Panel1.Controls.Add(Me.ComboBoxEx1)
        resources.ApplyResources(Me.Panel1, "Panel1")
        Me.Panel1.Name = "Panel1"
        '
        'DockSite4
        '
        Me.DockSite4.AccessibleRole = System.Windows.Forms.AccessibleRole.Window
        Me.DockSite4.Controls.Add(Me.BarStatus)
        resources.ApplyResources(Me.DockSite4, "DockSite4")
        Me.DockSite4.DocumentDockContainer = New DevComponents.DotNetBar.DocumentDockContainer(New DevComponents.DotNetBar.DocumentBaseContainer() {New DevComponents.DotNetBar.DocumentBarContainer(Me.BarStatus, 876, 95)}, DevComponents.DotNetBar.eOrientation.Vertical)
        Me.DockSite4.Name = "DockSite4"
        Me.DockSite4.TabStop = False
        '
        'BarStatus
        '
        resources.ApplyResources(Me.BarStatus, "BarStatus")
        Me.BarStatus.AccessibleRole = System.Windows.Forms.AccessibleRole.ToolBar
        Me.BarStatus.AutoHide = True
        Me.BarStatus.Controls.Add(Me.PanelDockContainer1)
        Me.BarStatus.GrabHandleStyle = DevComponents.DotNetBar.eGrabHandleStyle.Caption
        Me.BarStatus.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.DockContainerItem1})
        Me.BarStatus.LayoutType = DevComponents.DotNetBar.eLayoutType.DockContainer
        Me.BarStatus.Name = "BarStatus"
        Me.BarStatus.Stretch = True
        Me.BarStatus.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.BarStatus.TabStop = False
        '
        'PanelDockContainer1
        '
        Me.PanelDockContainer1.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.PanelDockContainer1.Controls.Add(Me.UserControlErrorList1)
        resources.ApplyResources(Me.PanelDockContainer1, "PanelDockContainer1")
        Me.PanelDockContainer1.Name = "PanelDockContainer1"
        Me.PanelDockContainer1.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.PanelDockContainer1.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.BarBackground
        Me.PanelDockContainer1.Style.BackColor2.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.BarBackground2
        Me.PanelDockContainer1.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.BarDockedBorder
        Me.PanelDockContainer1.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.ItemText
        Me.PanelDockContainer1.Style.GradientAngle = 90
        '
        'UserControlErrorList1
        '
        resources.ApplyResources(Me.UserControlErrorList1, "UserControlErrorList1")
        Me.UserControlErrorList1.ErrorOn = False
        Me.UserControlErrorList1.Name = "UserControlErrorList1"
        '
        'DockContainerItem1
        '
        Me.DockContainerItem1.Control = Me.PanelDockContainer1
        Me.DockContainerItem1.Name = "DockContainerItem1"
        resources.ApplyResources(Me.DockContainerItem1, "DockContainerItem1")
        '
        'DockSite1
        '
        Me.DockSite1.AccessibleRole = System.Windows.Forms.AccessibleRole.Window
        resources.ApplyResources(Me.DockSite1, "DockSite1")
        Me.DockSite1.DocumentDockContainer = New DevComponents.DotNetBar.DocumentDockContainer
        Me.DockSite1.Name = "DockSite1"
        Me.DockSite1.TabStop = False
        '
        'DockSite2
        '
        Me.DockSite2.AccessibleRole = System.Windows.Forms.AccessibleRole.Window
        resources.ApplyResources(Me.DockSite2, "DockSite2")
        Me.DockSite2.DocumentDockContainer = New DevComponents.DotNetBar.DocumentDockContainer
        Me.DockSite2.Name = "DockSite2"
        Me.DockSite2.TabStop = False
        '
        'DockSite8
        '
        Me.DockSite8.AccessibleRole = System.Windows.Forms.AccessibleRole.Window
        resources.ApplyResources(Me.DockSite8, "DockSite8")
        Me.DockSite8.Name = "DockSite8"
        Me.DockSite8.TabStop = False
        '
        'DockSite5
        '
        Me.DockSite5.AccessibleRole = System.Windows.Forms.AccessibleRole.Window
        resources.ApplyResources(Me.DockSite5, "DockSite5")
        Me.DockSite5.Name = "DockSite5"
        Me.DockSite5.TabStop = False
        '
        'DockSite6
        '
        Me.DockSite6.AccessibleRole = System.Windows.Forms.AccessibleRole.Window
        resources.ApplyResources(Me.DockSite6, "DockSite6")
        Me.DockSite6.Name = "DockSite6"
        Me.DockSite6.TabStop = False
        '
        'DockSite7
        '
        Me.DockSite7.AccessibleRole = System.Windows.Forms.AccessibleRole.Window
        resources.ApplyResources(Me.DockSite7, "DockSite7")
        Me.DockSite7.Name = "DockSite7"
        Me.DockSite7.TabStop = False
        '
        'DockSite3
        '
        Me.DockSite3.AccessibleRole = System.Windows.Forms.AccessibleRole.Window
        resources.ApplyResources(Me.DockSite3, "DockSite3")
        Me.DockSite3.DocumentDockContainer = New DevComponents.DotNetBar.DocumentDockContainer
        Me.DockSite3.Name = "DockSite3"
        Me.DockSite3.TabStop = False
        '
        'DotNetBarManager1
        '
        Me.DotNetBarManager1.AutoDispatchShortcuts.Add(DevComponents.DotNetBar.eShortcut.F1)
        Me.DotNetBarManager1.AutoDispatchShortcuts.Add(DevComponents.DotNetBar.eShortcut.CtrlC)
        Me.DotNetBarManager1.AutoDispatchShortcuts.Add(DevComponents.DotNetBar.eShortcut.CtrlA)
        Me.DotNetBarManager1.AutoDispatchShortcuts.Add(DevComponents.DotNetBar.eShortcut.CtrlV)
        Me.DotNetBarManager1.AutoDispatchShortcuts.Add(DevComponents.DotNetBar.eShortcut.CtrlX)
        Me.DotNetBarManager1.AutoDispatchShortcuts.Add(DevComponents.DotNetBar.eShortcut.CtrlZ)
        Me.DotNetBarManager1.AutoDispatchShortcuts.Add(DevComponents.DotNetBar.eShortcut.CtrlY)
        Me.DotNetBarManager1.AutoDispatchShortcuts.Add(DevComponents.DotNetBar.eShortcut.Del)
        Me.DotNetBarManager1.AutoDispatchShortcuts.Add(DevComponents.DotNetBar.eShortcut.Ins)
        Me.DotNetBarManager1.BottomDockSite = Me.DockSite4
        Me.DotNetBarManager1.EnableFullSizeDock = False
        Me.DotNetBarManager1.LeftDockSite = Me.DockSite1
        Me.DotNetBarManager1.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.DotNetBarManager1.ParentForm = Nothing
        Me.DotNetBarManager1.ParentUserControl = Me
        Me.DotNetBarManager1.RightDockSite = Me.DockSite2
        Me.DotNetBarManager1.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.DotNetBarManager1.ToolbarBottomDockSite = Me.DockSite8
        Me.DotNetBarManager1.ToolbarLeftDockSite = Me.DockSite5
        Me.DotNetBarManager1.ToolbarRightDockSite = Me.DockSite6
        Me.DotNetBarManager1.ToolbarTopDockSite = Me.DockSite7
        Me.DotNetBarManager1.TopDockSite = Me.DockSite3
        '
        'Codesigning
        '
        Me.Codesigning.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.Codesigning.Controls.Add(Me.RibbonBar13)
        resources.ApplyResources(Me.Codesigning, "Codesigning")
        Me.Codesigning.Name = "Codesigning"
        Me.Codesigning.Style.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.Codesigning.StyleMouseDown.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.Codesigning.StyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'RibbonBar13
        '
        Me.RibbonBar13.AutoOverflowEnabled = True
        Me.RibbonBar13.BackgroundMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.RibbonBar13.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.RibbonBar13.ContainerControlProcessDialogKey = True
        Me.RibbonBar13.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ButtonItemSignScript, Me.ItemContainer5, Me.ItemContainer21})
        Me.RibbonBar13.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        resources.ApplyResources(Me.RibbonBar13, "RibbonBar13")
        Me.RibbonBar13.Name = "RibbonBar13"
        Me.RibbonBar13.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.RibbonBar13.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.RibbonBar13.TitleStyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'ButtonItemSignScript
        '
        Me.ButtonItemSignScript.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.ButtonItemSignScript.CanCustomize = False
        Me.ButtonItemSignScript.Image = My.Resources.Resources.certificate_32
        Me.ButtonItemSignScript.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.ButtonItemSignScript.KeyTips = "SE"
        Me.ButtonItemSignScript.Name = "ButtonItemSignScript"
        Me.ButtonItemSignScript.SubItemsExpandWidth = 14
        Me.SuperTooltip1.SetSuperTooltip(Me.ButtonItemSignScript, New DevComponents.DotNetBar.SuperTooltipInfo(resources.GetString("ButtonItemSignScript.SuperTooltip"), My.Resources.Messages.licInfo2, resources.GetString("ButtonItemSignScript.SuperTooltip1"), CType(resources.GetObject("ButtonItemSignScript.SuperTooltip2"), System.Drawing.Image), CType(resources.GetObject("ButtonItemSignScript.SuperTooltip3"), System.Drawing.Image), CType(resources.GetObject("ButtonItemSignScript.SuperTooltip4"), DevComponents.DotNetBar.eTooltipColor), CType(resources.GetObject("ButtonItemSignScript.SuperTooltip5"), Boolean), CType(resources.GetObject("ButtonItemSignScript.SuperTooltip6"), Boolean), CType(resources.GetObject("ButtonItemSignScript.SuperTooltip7"), System.Drawing.Size)))
        resources.ApplyResources(Me.ButtonItemSignScript, "ButtonItemSignScript")
        '
        'ItemContainer5
        '
        Me.ItemContainer5.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ItemContainer5.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.ItemContainer5.Name = "ItemContainer5"
        Me.ItemContainer5.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ButtonItem18, Me.ButtonItem26})
        Me.ItemContainer5.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'ButtonItem18
        '
        Me.ButtonItem18.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.ButtonItem18.CanCustomize = False
        Me.ButtonItem18.Image = My.Resources.Resources.certificate_view1
        Me.ButtonItem18.KeyTips = "SS"
        Me.ButtonItem18.Name = "ButtonItem18"
        Me.SuperTooltip1.SetSuperTooltip(Me.ButtonItem18, New DevComponents.DotNetBar.SuperTooltipInfo(resources.GetString("ButtonItem18.SuperTooltip"), My.Resources.Messages.licInfo2, resources.GetString("ButtonItem18.SuperTooltip1"), CType(resources.GetObject("ButtonItem18.SuperTooltip2"), System.Drawing.Image), CType(resources.GetObject("ButtonItem18.SuperTooltip3"), System.Drawing.Image), CType(resources.GetObject("ButtonItem18.SuperTooltip4"), DevComponents.DotNetBar.eTooltipColor), CType(resources.GetObject("ButtonItem18.SuperTooltip5"), Boolean), CType(resources.GetObject("ButtonItem18.SuperTooltip6"), Boolean), CType(resources.GetObject("ButtonItem18.SuperTooltip7"), System.Drawing.Size)))
        resources.ApplyResources(Me.ButtonItem18, "ButtonItem18")
        '
        'ButtonItem26
        '
        Me.ButtonItem26.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.ButtonItem26.CanCustomize = False
        Me.ButtonItem26.Image = My.Resources.Resources.certificate_new
        Me.ButtonItem26.KeyTips = "SC"
        Me.ButtonItem26.Name = "ButtonItem26"
        Me.SuperTooltip1.SetSuperTooltip(Me.ButtonItem26, New DevComponents.DotNetBar.SuperTooltipInfo(resources.GetString("ButtonItem26.SuperTooltip"), My.Resources.Messages.licInfo2, resources.GetString("ButtonItem26.SuperTooltip1"), CType(resources.GetObject("ButtonItem26.SuperTooltip2"), System.Drawing.Image), CType(resources.GetObject("ButtonItem26.SuperTooltip3"), System.Drawing.Image), CType(resources.GetObject("ButtonItem26.SuperTooltip4"), DevComponents.DotNetBar.eTooltipColor), CType(resources.GetObject("ButtonItem26.SuperTooltip5"), Boolean), CType(resources.GetObject("ButtonItem26.SuperTooltip6"), Boolean), CType(resources.GetObject("ButtonItem26.SuperTooltip7"), System.Drawing.Size)))
        resources.ApplyResources(Me.ButtonItem26, "ButtonItem26")
        '
        'ItemContainer21
        '
        Me.ItemContainer21.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ItemContainer21.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.ItemContainer21.Name = "ItemContainer21"
        Me.ItemContainer21.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ButtonItem27, Me.ButtonItem29})
        Me.ItemContainer21.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'ButtonItem27
        '
        Me.ButtonItem27.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.ButtonItem27.CanCustomize = False
        Me.ButtonItem27.Image = My.Resources.Resources.certificate_ok1
        Me.ButtonItem27.KeyTips = "SV"
        Me.ButtonItem27.Name = "ButtonItem27"
        Me.SuperTooltip1.SetSuperTooltip(Me.ButtonItem27, New DevComponents.DotNetBar.SuperTooltipInfo(resources.GetString("ButtonItem27.SuperTooltip"), My.Resources.Messages.licInfo2, resources.GetString("ButtonItem27.SuperTooltip1"), CType(resources.GetObject("ButtonItem27.SuperTooltip2"), System.Drawing.Image), CType(resources.GetObject("ButtonItem27.SuperTooltip3"), System.Drawing.Image), CType(resources.GetObject("ButtonItem27.SuperTooltip4"), DevComponents.DotNetBar.eTooltipColor), CType(resources.GetObject("ButtonItem27.SuperTooltip5"), Boolean), CType(resources.GetObject("ButtonItem27.SuperTooltip6"), Boolean), CType(resources.GetObject("ButtonItem27.SuperTooltip7"), System.Drawing.Size)))
        resources.ApplyResources(Me.ButtonItem27, "ButtonItem27")
        '
        'ButtonItem29
        '
        Me.ButtonItem29.CanCustomize = False
        Me.ButtonItem29.KeyTips = "SU"
        Me.ButtonItem29.Name = "ButtonItem29"
        Me.SuperTooltip1.SetSuperTooltip(Me.ButtonItem29, New DevComponents.DotNetBar.SuperTooltipInfo(resources.GetString("ButtonItem29.SuperTooltip"), My.Resources.Messages.licInfo2, resources.GetString("ButtonItem29.SuperTooltip1"), CType(resources.GetObject("ButtonItem29.SuperTooltip2"), System.Drawing.Image), CType(resources.GetObject("ButtonItem29.SuperTooltip3"), System.Drawing.Image), CType(resources.GetObject("ButtonItem29.SuperTooltip4"), DevComponents.DotNetBar.eTooltipColor), CType(resources.GetObject("ButtonItem29.SuperTooltip5"), Boolean), CType(resources.GetObject("ButtonItem29.SuperTooltip6"), Boolean), CType(resources.GetObject("ButtonItem29.SuperTooltip7"), System.Drawing.Size)))
        resources.ApplyResources(Me.ButtonItem29, "ButtonItem29")
        '
        'PSEditorControl
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.Codesigning)
        Me.Controls.Add(Me.Execution)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.DockSite2)
        Me.Controls.Add(Me.DockSite1)
        Me.Controls.Add(Me.DockSite3)
        Me.Controls.Add(Me.DockSite4)
        Me.Controls.Add(Me.DockSite5)
        Me.Controls.Add(Me.DockSite6)
        Me.Controls.Add(Me.DockSite7)
        Me.Controls.Add(Me.DockSite8)
        Me.Name = "PSEditorControl"
        Me.Controls.SetChildIndex(Me.PanelExitInput, 0)
        Me.Controls.SetChildIndex(Me.SyntaxEditorMain, 0)
        Me.Controls.SetChildIndex(Me.DockSite8, 0)
        Me.Controls.SetChildIndex(Me.DockSite7, 0)
        Me.Controls.SetChildIndex(Me.DockSite6, 0)
        Me.Controls.SetChildIndex(Me.DockSite5, 0)
        Me.Controls.SetChildIndex(Me.DockSite4, 0)
        Me.Controls.SetChildIndex(Me.DockSite3, 0)
        Me.Controls.SetChildIndex(Me.DockSite1, 0)
        Me.Controls.SetChildIndex(Me.DockSite2, 0)
        Me.Controls.SetChildIndex(Me.Panel1, 0)
        Me.Controls.SetChildIndex(Me.Execution, 0)
        Me.Controls.SetChildIndex(Me.Codesigning, 0)
        Me.PanelExitInput.ResumeLayout(False)
        Me.PanelExitInput.PerformLayout()
        Me.Execution.ResumeLayout(False)
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.DockSite4.ResumeLayout(False)
        CType(Me.BarStatus, System.ComponentModel.ISupportInitialize).EndInit()
        Me.BarStatus.ResumeLayout(False)
        Me.PanelDockContainer1.ResumeLayout(False)
        Me.Codesigning.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
