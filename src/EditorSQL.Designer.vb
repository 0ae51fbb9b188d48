Imports ActiproSoftware.SyntaxEditor

<DoNotObfuscate()> _
Partial Class EditorSQL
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

    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(EditorSQL))
        Me.Execution = New DevComponents.DotNetBar.RibbonBarMergeContainer()
        Me.RibbonBar3 = New DevComponents.DotNetBar.RibbonBar()
        Me.ButtonItemRun = New DevComponents.DotNetBar.ButtonItem()
        Me.ButtonItemCancel = New DevComponents.DotNetBar.ButtonItem()
        Me.ItemContainer22 = New DevComponents.DotNetBar.ItemContainer()
        Me.ButtonItemComment = New DevComponents.DotNetBar.ButtonItem()
        Me.ButtonItemRemoveComments = New DevComponents.DotNetBar.ButtonItem()
        Me.RibbonBar10 = New DevComponents.DotNetBar.RibbonBar()
        Me.ItemContainer8 = New DevComponents.DotNetBar.ItemContainer()
        Me.ItemContainer6 = New DevComponents.DotNetBar.ItemContainer()
        Me.ItemContainer7 = New DevComponents.DotNetBar.ItemContainer()
        Me.SliderItem2 = New DevComponents.DotNetBar.SliderItem()
        Me.ComboBoxEx1 = New DevComponents.DotNetBar.Controls.ComboBoxEx()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.DotNetBarManager1 = New DevComponents.DotNetBar.DotNetBarManager(Me.components)
        Me.DockSite4 = New DevComponents.DotNetBar.DockSite()
        Me.BarStatus = New DevComponents.DotNetBar.Bar()
        Me.PanelDockContainer1 = New DevComponents.DotNetBar.PanelDockContainer()
        Me.UserControlErrorList1 = New PSP.UserControlErrorList()
        Me.DockContainerItem1 = New DevComponents.DotNetBar.DockContainerItem()
        Me.DockSite1 = New DevComponents.DotNetBar.DockSite()
        Me.DockSite2 = New DevComponents.DotNetBar.DockSite()
        Me.DockSite8 = New DevComponents.DotNetBar.DockSite()
        Me.DockSite5 = New DevComponents.DotNetBar.DockSite()
        Me.DockSite6 = New DevComponents.DotNetBar.DockSite()
        Me.DockSite7 = New DevComponents.DotNetBar.DockSite()
        Me.DockSite3 = New DevComponents.DotNetBar.DockSite()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.InsertSnippetToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemBlockComments = New System.Windows.Forms.ToolStripMenuItem()
        Me.BlockCommentToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.UncommentToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemLineIndenting = New System.Windows.Forms.ToolStripMenuItem()
        Me.IncreaseLineIndentToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DecreaseLineIndentToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OutliningToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CollapseAllOutliningToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExpandAllOutliningToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemBookmarks = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemToggleBookmark = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemEnableAllBookmarks = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemEnableBookmark = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemMoveNextBookmark = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemMovePrevBookmark = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemClearAllBookmarks = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.CopyToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CopyAsHTMLSourceToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AppendButtonMenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.CutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PasteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.RunSelectionToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AllToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SelectionToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.UpToHereToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FromHereToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.RunToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.AutoformatToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SyntaxCheckToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PanelExitInput.SuspendLayout()
        Me.Execution.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.DockSite4.SuspendLayout()
        CType(Me.BarStatus, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.BarStatus.SuspendLayout()
        Me.PanelDockContainer1.SuspendLayout()
        Me.ContextMenuStrip1.SuspendLayout()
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
        Me.Execution.ColorSchemeStyle = CType(8, DevComponents.DotNetBar.eDotNetBarStyle)
        Me.Execution.Controls.Add(Me.RibbonBar3)
        resources.ApplyResources(Me.Execution, "Execution")
        Me.Execution.Name = "Execution"
        Me.Execution.Style.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.Execution.StyleMouseDown.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.Execution.StyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'RibbonBar3
        '
        Me.RibbonBar3.AutoOverflowEnabled = False
        Me.RibbonBar3.BackgroundMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.RibbonBar3.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.RibbonBar3.ContainerControlProcessDialogKey = True
        Me.RibbonBar3.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ButtonItemRun, Me.ButtonItemCancel, Me.ItemContainer22})
        Me.RibbonBar3.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        resources.ApplyResources(Me.RibbonBar3, "RibbonBar3")
        Me.RibbonBar3.Name = "RibbonBar3"
        Me.RibbonBar3.Style = CType(8, DevComponents.DotNetBar.eDotNetBarStyle)
        Me.RibbonBar3.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.RibbonBar3.TitleStyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'ButtonItemRun
        '
        Me.ButtonItemRun.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.ButtonItemRun.CanCustomize = False
        Me.ButtonItemRun.Enabled = False
        Me.ButtonItemRun.Image = My.Resources.Resources.media_play_32
        Me.ButtonItemRun.ImageFixedSize = New System.Drawing.Size(32, 32)
        Me.ButtonItemRun.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.ButtonItemRun.KeyTips = "R"
        Me.ButtonItemRun.Name = "ButtonItemRun"
        Me.ButtonItemRun.Shortcuts.Add(DevComponents.DotNetBar.eShortcut.F5)
        resources.ApplyResources(Me.ButtonItemRun, "ButtonItemRun")
        '
        'ButtonItemCancel
        '
        Me.ButtonItemCancel.CanCustomize = False
        Me.ButtonItemCancel.Enabled = False
        Me.ButtonItemCancel.Image = My.Resources.Resources.media_stop_32
        Me.ButtonItemCancel.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.ButtonItemCancel.KeyTips = "C"
        Me.ButtonItemCancel.Name = "ButtonItemCancel"
        Me.ButtonItemCancel.Shortcuts.Add(DevComponents.DotNetBar.eShortcut.F10)
        resources.ApplyResources(Me.ButtonItemCancel, "ButtonItemCancel")
        '
        'ItemContainer22
        '
        Me.ItemContainer22.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ItemContainer22.BeginGroup = True
        Me.ItemContainer22.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.ItemContainer22.Name = "ItemContainer22"
        Me.ItemContainer22.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ButtonItemComment, Me.ButtonItemRemoveComments})
        Me.ItemContainer22.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'ButtonItemComment
        '
        Me.ButtonItemComment.CanCustomize = False
        Me.ButtonItemComment.Image = My.Resources.Resources.comment1
        Me.ButtonItemComment.KeyTips = "C"
        Me.ButtonItemComment.Name = "ButtonItemComment"
        resources.ApplyResources(Me.ButtonItemComment, "ButtonItemComment")
        '
        'ButtonItemRemoveComments
        '
        Me.ButtonItemRemoveComments.CanCustomize = False
        Me.ButtonItemRemoveComments.Image = My.Resources.Resources.comment2
        Me.ButtonItemRemoveComments.KeyTips = "D"
        Me.ButtonItemRemoveComments.Name = "ButtonItemRemoveComments"
        resources.ApplyResources(Me.ButtonItemRemoveComments, "ButtonItemRemoveComments")
        '
        'RibbonBar10
        '
        Me.RibbonBar10.AutoOverflowEnabled = True
        Me.RibbonBar10.BackgroundMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.RibbonBar10.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.RibbonBar10.ContainerControlProcessDialogKey = True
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
        Me.ItemContainer7.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'SliderItem2
        '
        Me.SliderItem2.LabelVisible = False
        Me.SliderItem2.Maximum = 1000
        Me.SliderItem2.Name = "SliderItem2"
        Me.SliderItem2.Value = 500
        '
        'ComboBoxEx1
        '
        Me.ComboBoxEx1.DisplayMember = "Text"
        resources.ApplyResources(Me.ComboBoxEx1, "ComboBoxEx1")
        Me.ComboBoxEx1.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.ComboBoxEx1.FormattingEnabled = True
        Me.ComboBoxEx1.Name = "ComboBoxEx1"
        Me.ComboBoxEx1.Style = CType(3, DevComponents.DotNetBar.eDotNetBarStyle)
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.White
        Me.Panel1.Controls.Add(Me.ComboBoxEx1)
        resources.ApplyResources(Me.Panel1, "Panel1")
        Me.Panel1.Name = "Panel1"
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
        Me.DotNetBarManager1.RightDockSite = Me.DockSite2
        Me.DotNetBarManager1.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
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
        resources.ApplyResources(Me.DockSite4, "DockSite4")
        Me.DockSite4.DocumentDockContainer = New DevComponents.DotNetBar.DocumentDockContainer(New DevComponents.DotNetBar.DocumentBaseContainer() {New DevComponents.DotNetBar.DocumentBarContainer(Me.BarStatus, 892, 95)}, DevComponents.DotNetBar.eOrientation.Vertical)
        Me.DockSite4.Name = "DockSite4"
        Me.DockSite4.TabStop = False
        '
        'BarStatus
        '
        resources.ApplyResources(Me.BarStatus, "BarStatus")
        Me.BarStatus.AccessibleRole = System.Windows.Forms.AccessibleRole.ToolBar
        Me.BarStatus.AutoHide = True
        Me.BarStatus.Controls.Add(Me.PanelDockContainer1)
        Me.BarStatus.GrabHandleStyle = CType(8, DevComponents.DotNetBar.eGrabHandleStyle)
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
        Me.PanelDockContainer1.Style.BackColor1.ColorSchemePart = CType(0, DevComponents.DotNetBar.eColorSchemePart)
        Me.PanelDockContainer1.Style.BackColor2.ColorSchemePart = CType(1, DevComponents.DotNetBar.eColorSchemePart)
        Me.PanelDockContainer1.Style.BorderColor.ColorSchemePart = CType(8, DevComponents.DotNetBar.eColorSchemePart)
        Me.PanelDockContainer1.Style.ForeColor.ColorSchemePart = CType(40, DevComponents.DotNetBar.eColorSchemePart)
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
        Me.DockSite1.DocumentDockContainer = New DevComponents.DotNetBar.DocumentDockContainer()
        Me.DockSite1.Name = "DockSite1"
        Me.DockSite1.TabStop = False
        '
        'DockSite2
        '
        Me.DockSite2.AccessibleRole = System.Windows.Forms.AccessibleRole.Window
        resources.ApplyResources(Me.DockSite2, "DockSite2")
        Me.DockSite2.DocumentDockContainer = New DevComponents.DotNetBar.DocumentDockContainer()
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
        Me.DockSite3.DocumentDockContainer = New DevComponents.DotNetBar.DocumentDockContainer()
        Me.DockSite3.Name = "DockSite3"
        Me.DockSite3.TabStop = False
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.InsertSnippetToolStripMenuItem, Me.ToolStripMenuItemBlockComments, Me.ToolStripMenuItemLineIndenting, Me.OutliningToolStripMenuItem, Me.ToolStripMenuItemBookmarks, Me.ToolStripSeparator1, Me.CopyToolStripMenuItem, Me.CopyAsHTMLSourceToolStripMenuItem, Me.AppendButtonMenu, Me.CutToolStripMenuItem, Me.PasteToolStripMenuItem, Me.ToolStripSeparator2, Me.RunSelectionToolStripMenuItem, Me.ToolStripSeparator4, Me.RunToolStripMenuItem, Me.ToolStripSeparator3, Me.AutoformatToolStripMenuItem, Me.SyntaxCheckToolStripMenuItem})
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
        Me.OutliningToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CollapseAllOutliningToolStripMenuItem, Me.ExpandAllOutliningToolStripMenuItem})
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
        Me.SyntaxCheckToolStripMenuItem.Checked = True
        Me.SyntaxCheckToolStripMenuItem.CheckOnClick = True
        Me.SyntaxCheckToolStripMenuItem.CheckState = System.Windows.Forms.CheckState.Checked
        Me.SyntaxCheckToolStripMenuItem.Name = "SyntaxCheckToolStripMenuItem"
        resources.ApplyResources(Me.SyntaxCheckToolStripMenuItem, "SyntaxCheckToolStripMenuItem")
        '
        'EditorSQL
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.Execution)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.DockSite3)
        Me.Controls.Add(Me.DockSite4)
        Me.Controls.Add(Me.DockSite1)
        Me.Controls.Add(Me.DockSite2)
        Me.Controls.Add(Me.DockSite5)
        Me.Controls.Add(Me.DockSite6)
        Me.Controls.Add(Me.DockSite7)
        Me.Controls.Add(Me.DockSite8)
        Me.Name = "EditorSQL"
        Me.Controls.SetChildIndex(Me.SyntaxEditorMain, 0)
        Me.Controls.SetChildIndex(Me.DockSite8, 0)
        Me.Controls.SetChildIndex(Me.DockSite7, 0)
        Me.Controls.SetChildIndex(Me.DockSite6, 0)
        Me.Controls.SetChildIndex(Me.DockSite5, 0)
        Me.Controls.SetChildIndex(Me.DockSite2, 0)
        Me.Controls.SetChildIndex(Me.DockSite1, 0)
        Me.Controls.SetChildIndex(Me.DockSite4, 0)
        Me.Controls.SetChildIndex(Me.DockSite3, 0)
        Me.Controls.SetChildIndex(Me.Panel1, 0)
        Me.Controls.SetChildIndex(Me.Execution, 0)
        Me.Controls.SetChildIndex(Me.PanelExitInput, 0)
        Me.PanelExitInput.ResumeLayout(False)
        Me.PanelExitInput.PerformLayout()
        Me.Execution.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.DockSite4.ResumeLayout(False)
        CType(Me.BarStatus, System.ComponentModel.ISupportInitialize).EndInit()
        Me.BarStatus.ResumeLayout(False)
        Me.PanelDockContainer1.ResumeLayout(False)
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Execution As DevComponents.DotNetBar.RibbonBarMergeContainer
    Friend WithEvents RibbonBar10 As DevComponents.DotNetBar.RibbonBar
    Friend WithEvents ItemContainer8 As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents ItemContainer6 As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents ItemContainer7 As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents SliderItem2 As DevComponents.DotNetBar.SliderItem
    Friend WithEvents RibbonBar3 As DevComponents.DotNetBar.RibbonBar
    Friend WithEvents ButtonItemRun As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ButtonItemCancel As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ComboBoxEx1 As DevComponents.DotNetBar.Controls.ComboBoxEx
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents ItemContainer22 As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents ButtonItemComment As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ButtonItemRemoveComments As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents DotNetBarManager1 As DevComponents.DotNetBar.DotNetBarManager
    Friend WithEvents DockSite4 As DevComponents.DotNetBar.DockSite
    Friend WithEvents BarStatus As DevComponents.DotNetBar.Bar
    Friend WithEvents PanelDockContainer1 As DevComponents.DotNetBar.PanelDockContainer
    Friend WithEvents UserControlErrorList1 As UserControlErrorList
    Friend WithEvents DockContainerItem1 As DevComponents.DotNetBar.DockContainerItem
    Friend WithEvents DockSite1 As DevComponents.DotNetBar.DockSite
    Friend WithEvents DockSite2 As DevComponents.DotNetBar.DockSite
    Friend WithEvents DockSite3 As DevComponents.DotNetBar.DockSite
    Friend WithEvents DockSite8 As DevComponents.DotNetBar.DockSite
    Friend WithEvents DockSite5 As DevComponents.DotNetBar.DockSite
    Friend WithEvents DockSite6 As DevComponents.DotNetBar.DockSite
    Friend WithEvents DockSite7 As DevComponents.DotNetBar.DockSite
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents InsertSnippetToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemBlockComments As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BlockCommentToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents UncommentToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemLineIndenting As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents IncreaseLineIndentToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DecreaseLineIndentToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OutliningToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CollapseAllOutliningToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExpandAllOutliningToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemBookmarks As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemToggleBookmark As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemEnableAllBookmarks As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemEnableBookmark As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemMoveNextBookmark As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemMovePrevBookmark As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemClearAllBookmarks As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents CopyToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CopyAsHTMLSourceToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AppendButtonMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CutToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PasteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents RunSelectionToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AllToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SelectionToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents UpToHereToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FromHereToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents RunToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents AutoformatToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SyntaxCheckToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

End Class
