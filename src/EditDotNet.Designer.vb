<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class EditDotNet
    Inherits PSP.UserControlEditorBase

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(EditDotNet))
        Me.Start = New DevComponents.DotNetBar.RibbonBarMergeContainer
        Me.RibbonBar1 = New DevComponents.DotNetBar.RibbonBar
        Me.ButtonItemRun = New DevComponents.DotNetBar.ButtonItem
        Me.ButtonItemCreateExe = New DevComponents.DotNetBar.ButtonItem
        Me.DotNetBarManager1 = New DevComponents.DotNetBar.DotNetBarManager(Me.components)
        Me.DockSite4 = New DevComponents.DotNetBar.DockSite
        Me.BarStatus = New DevComponents.DotNetBar.Bar
        Me.PanelDockContainer3 = New DevComponents.DotNetBar.PanelDockContainer
        Me.UserControlErrorList1 = New UserControlErrorList
        Me.PanelDockContainer2 = New DevComponents.DotNetBar.PanelDockContainer
        Me.xsdDocumentOutlineTreeView = New System.Windows.Forms.TreeView
        Me.PanelDockContainer1 = New DevComponents.DotNetBar.PanelDockContainer
        Me.ListViewReferences = New System.Windows.Forms.ListView
        Me.ColumnHeader4 = New System.Windows.Forms.ColumnHeader
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip
        Me.ToolStripDropDownButton1 = New System.Windows.Forms.ToolStripDropDownButton
        Me.FileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ByNameToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripButtonRemoveRef = New System.Windows.Forms.ToolStripButton
        Me.DockContainerItem3 = New DevComponents.DotNetBar.DockContainerItem
        Me.DockContainerItem2 = New DevComponents.DotNetBar.DockContainerItem
        Me.DockContainerItem1 = New DevComponents.DotNetBar.DockContainerItem
        Me.DockSite1 = New DevComponents.DotNetBar.DockSite
        Me.DockSite2 = New DevComponents.DotNetBar.DockSite
        Me.DockSite8 = New DevComponents.DotNetBar.DockSite
        Me.DockSite5 = New DevComponents.DotNetBar.DockSite
        Me.DockSite6 = New DevComponents.DotNetBar.DockSite
        Me.DockSite7 = New DevComponents.DotNetBar.DockSite
        Me.DockSite3 = New DevComponents.DotNetBar.DockSite
        Me.typeMemberDropDownList = New ActiproSoftware.SyntaxEditor.Addons.DotNet.Dom.TypeMemberDropDownList
        Me.DockContainerItem5 = New DevComponents.DotNetBar.DockContainerItem
        Me.PanelExitInput.SuspendLayout()
        Me.Start.SuspendLayout()
        Me.DockSite4.SuspendLayout()
        CType(Me.BarStatus, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.BarStatus.SuspendLayout()
        Me.PanelDockContainer3.SuspendLayout()
        Me.PanelDockContainer2.SuspendLayout()
        Me.PanelDockContainer1.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'SyntaxEditorMain
        '
        Me.SyntaxEditorMain.DefaultContextMenuEnabled = False
        Me.SyntaxEditorMain.Dock = System.Windows.Forms.DockStyle.None
        Me.SyntaxEditorMain.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.0!)
        Me.SyntaxEditorMain.IntelliPrompt.DropShadowEnabled = True
        Me.SyntaxEditorMain.IntelliPrompt.ParameterInfo.HideOnParentFormDeactivate = True
        Me.SyntaxEditorMain.LineNumberMarginFont = New System.Drawing.Font("Microsoft Sans Serif", 6.0!)
        Me.SyntaxEditorMain.LineNumberMarginVisible = False
        Me.SyntaxEditorMain.Size = New System.Drawing.Size(570, 313)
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
        Me.Start.Location = New System.Drawing.Point(34, 89)
        Me.Start.Name = "Start"
        Me.Start.RibbonTabText = "&Start"
        Me.Start.Size = New System.Drawing.Size(122, 88)
        Me.Start.Style.Class = My.Resources.Messages.txtTrial1
        Me.Start.Style.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.Start.StyleMouseDown.Class = My.Resources.Messages.txtTrial1
        Me.Start.StyleMouseDown.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.Start.StyleMouseOver.Class = My.Resources.Messages.txtTrial1
        Me.Start.StyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.Start.TabIndex = 5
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
        Me.RibbonBar1.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ButtonItemRun, Me.ButtonItemCreateExe})
        Me.RibbonBar1.LicenseKey = "YOUR-DOTNETBAR-LICENSE-KEY"
        Me.RibbonBar1.Location = New System.Drawing.Point(0, 0)
        Me.RibbonBar1.Name = "RibbonBar1"
        Me.RibbonBar1.Size = New System.Drawing.Size(92, 88)
        Me.RibbonBar1.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.RibbonBar1.TabIndex = 0
        Me.RibbonBar1.Text = "Execute"
        Me.RibbonBar1.TitleStyle.Class = My.Resources.Messages.txtTrial1
        Me.RibbonBar1.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.RibbonBar1.TitleStyleMouseOver.Class = My.Resources.Messages.txtTrial1
        Me.RibbonBar1.TitleStyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'ButtonItemRun
        '
        Me.ButtonItemRun.CanCustomize = False
        Me.ButtonItemRun.Image = CType(resources.GetObject("ButtonItemRun.Image"), System.Drawing.Image)
        Me.ButtonItemRun.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.ButtonItemRun.KeyTips = "R"
        Me.ButtonItemRun.Name = "ButtonItemRun"
        Me.SuperTooltip1.SetSuperTooltip(Me.ButtonItemRun, New DevComponents.DotNetBar.SuperTooltipInfo("Run", My.Resources.Messages.txtTrial1, "Run the code.", Nothing, Nothing, DevComponents.DotNetBar.eTooltipColor.System, True, False, New System.Drawing.Size(0, 0)))
        Me.ButtonItemRun.Text = "Run"
        '
        'ButtonItemCreateExe
        '
        Me.ButtonItemCreateExe.CanCustomize = False
        Me.ButtonItemCreateExe.Image = CType(resources.GetObject("ButtonItemCreateExe.Image"), System.Drawing.Image)
        Me.ButtonItemCreateExe.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.ButtonItemCreateExe.KeyTips = "E"
        Me.ButtonItemCreateExe.Name = "ButtonItemCreateExe"
        Me.SuperTooltip1.SetSuperTooltip(Me.ButtonItemCreateExe, New DevComponents.DotNetBar.SuperTooltipInfo("Create EXE", My.Resources.Messages.txtTrial1, "Create an executable.", Nothing, Nothing, DevComponents.DotNetBar.eTooltipColor.System, True, False, New System.Drawing.Size(0, 0)))
        Me.ButtonItemCreateExe.Text = "Create EXE"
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
        Me.DotNetBarManager1.LicenseKey = "YOUR-DOTNETBAR-LICENSE-KEY"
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
        Me.DockSite4.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.DockSite4.DocumentDockContainer = New DevComponents.DotNetBar.DocumentDockContainer(New DevComponents.DotNetBar.DocumentBaseContainer() {New DevComponents.DotNetBar.DocumentBarContainer(Me.BarStatus, 806, 127)}, DevComponents.DotNetBar.eOrientation.Vertical)
        Me.DockSite4.Location = New System.Drawing.Point(0, 405)
        Me.DockSite4.Name = "DockSite4"
        Me.DockSite4.Size = New System.Drawing.Size(806, 130)
        Me.DockSite4.TabIndex = 12
        Me.DockSite4.TabStop = False
        '
        'BarStatus
        '
        Me.BarStatus.AccessibleDescription = "DotNetBar Bar (BarStatus)"
        Me.BarStatus.AccessibleName = "DotNetBar Bar"
        Me.BarStatus.AccessibleRole = System.Windows.Forms.AccessibleRole.ToolBar
        Me.BarStatus.AutoHide = True
        Me.BarStatus.Controls.Add(Me.PanelDockContainer3)
        Me.BarStatus.Controls.Add(Me.PanelDockContainer2)
        Me.BarStatus.Controls.Add(Me.PanelDockContainer1)
        Me.BarStatus.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BarStatus.GrabHandleStyle = DevComponents.DotNetBar.eGrabHandleStyle.ResizeHandle
        Me.BarStatus.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.DockContainerItem3, Me.DockContainerItem2, Me.DockContainerItem1})
        Me.BarStatus.LayoutType = DevComponents.DotNetBar.eLayoutType.DockContainer
        Me.BarStatus.Location = New System.Drawing.Point(0, 3)
        Me.BarStatus.Name = "BarStatus"
        Me.BarStatus.SelectedDockTab = 0
        Me.BarStatus.Size = New System.Drawing.Size(806, 127)
        Me.BarStatus.Stretch = True
        Me.BarStatus.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.BarStatus.TabIndex = 0
        Me.BarStatus.TabStop = False
        Me.BarStatus.Text = "Error List"
        Me.BarStatus.Visible = False
        '
        'PanelDockContainer3
        '
        Me.PanelDockContainer3.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.PanelDockContainer3.Controls.Add(Me.UserControlErrorList1)
        Me.PanelDockContainer3.Location = New System.Drawing.Point(3, 23)
        Me.PanelDockContainer3.Name = "PanelDockContainer3"
        Me.PanelDockContainer3.Size = New System.Drawing.Size(800, 76)
        Me.PanelDockContainer3.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.PanelDockContainer3.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.BarBackground
        Me.PanelDockContainer3.Style.BackColor2.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.BarBackground2
        Me.PanelDockContainer3.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.BarDockedBorder
        Me.PanelDockContainer3.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.ItemText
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
        Me.UserControlErrorList1.Size = New System.Drawing.Size(800, 76)
        Me.UserControlErrorList1.TabIndex = 0
        '
        'PanelDockContainer2
        '
        Me.PanelDockContainer2.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.PanelDockContainer2.Controls.Add(Me.xsdDocumentOutlineTreeView)
        Me.PanelDockContainer2.Location = New System.Drawing.Point(3, 23)
        Me.PanelDockContainer2.Name = "PanelDockContainer2"
        Me.PanelDockContainer2.Size = New System.Drawing.Size(800, 76)
        Me.PanelDockContainer2.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.PanelDockContainer2.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.BarBackground
        Me.PanelDockContainer2.Style.BackColor2.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.BarBackground2
        Me.PanelDockContainer2.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.BarDockedBorder
        Me.PanelDockContainer2.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.ItemText
        Me.PanelDockContainer2.Style.GradientAngle = 90
        Me.PanelDockContainer2.TabIndex = 2
        '
        'xsdDocumentOutlineTreeView
        '
        Me.xsdDocumentOutlineTreeView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.xsdDocumentOutlineTreeView.Location = New System.Drawing.Point(0, 0)
        Me.xsdDocumentOutlineTreeView.Name = "xsdDocumentOutlineTreeView"
        Me.xsdDocumentOutlineTreeView.Size = New System.Drawing.Size(800, 76)
        Me.xsdDocumentOutlineTreeView.TabIndex = 0
        '
        'PanelDockContainer1
        '
        Me.PanelDockContainer1.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.PanelDockContainer1.Controls.Add(Me.ListViewReferences)
        Me.PanelDockContainer1.Controls.Add(Me.ToolStrip1)
        Me.PanelDockContainer1.Location = New System.Drawing.Point(3, 23)
        Me.PanelDockContainer1.Name = "PanelDockContainer1"
        Me.PanelDockContainer1.Size = New System.Drawing.Size(800, 76)
        Me.PanelDockContainer1.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.PanelDockContainer1.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.BarBackground
        Me.PanelDockContainer1.Style.BackColor2.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.BarBackground2
        Me.PanelDockContainer1.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.BarDockedBorder
        Me.PanelDockContainer1.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.ItemText
        Me.PanelDockContainer1.Style.GradientAngle = 90
        Me.PanelDockContainer1.TabIndex = 0
        '
        'ListViewReferences
        '
        Me.ListViewReferences.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader4})
        Me.ListViewReferences.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ListViewReferences.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.ListViewReferences.Location = New System.Drawing.Point(0, 25)
        Me.ListViewReferences.Name = "ListViewReferences"
        Me.ListViewReferences.Size = New System.Drawing.Size(800, 51)
        Me.ListViewReferences.TabIndex = 0
        Me.ListViewReferences.UseCompatibleStateImageBehavior = False
        Me.ListViewReferences.View = System.Windows.Forms.View.Details
        '
        'ToolStrip1
        '
        Me.ToolStrip1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripDropDownButton1, Me.ToolStripButtonRemoveRef})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(800, 25)
        Me.ToolStrip1.TabIndex = 1
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'ToolStripDropDownButton1
        '
        Me.ToolStripDropDownButton1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripDropDownButton1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileToolStripMenuItem, Me.ByNameToolStripMenuItem})
        Me.ToolStripDropDownButton1.Image = CType(resources.GetObject("ToolStripDropDownButton1.Image"), System.Drawing.Image)
        Me.ToolStripDropDownButton1.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripDropDownButton1.Name = "ToolStripDropDownButton1"
        Me.ToolStripDropDownButton1.Size = New System.Drawing.Size(29, 22)
        Me.ToolStripDropDownButton1.ToolTipText = "Add reference"
        '
        'FileToolStripMenuItem
        '
        Me.FileToolStripMenuItem.Name = "FileToolStripMenuItem"
        Me.FileToolStripMenuItem.Size = New System.Drawing.Size(135, 22)
        Me.FileToolStripMenuItem.Text = "by File Path"
        '
        'ByNameToolStripMenuItem
        '
        Me.ByNameToolStripMenuItem.Name = "ByNameToolStripMenuItem"
        Me.ByNameToolStripMenuItem.Size = New System.Drawing.Size(135, 22)
        Me.ByNameToolStripMenuItem.Text = "by Name"
        Me.ByNameToolStripMenuItem.Visible = False
        '
        'ToolStripButtonRemoveRef
        '
        Me.ToolStripButtonRemoveRef.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonRemoveRef.Enabled = False
        Me.ToolStripButtonRemoveRef.Image = CType(resources.GetObject("ToolStripButtonRemoveRef.Image"), System.Drawing.Image)
        Me.ToolStripButtonRemoveRef.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonRemoveRef.Name = "ToolStripButtonRemoveRef"
        Me.ToolStripButtonRemoveRef.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButtonRemoveRef.ToolTipText = "Delete reference"
        '
        'DockContainerItem3
        '
        Me.DockContainerItem3.Control = Me.PanelDockContainer3
        Me.DockContainerItem3.Name = "DockContainerItem3"
        Me.DockContainerItem3.Text = "Error List"
        '
        'DockContainerItem2
        '
        Me.DockContainerItem2.Control = Me.PanelDockContainer2
        Me.DockContainerItem2.Name = "DockContainerItem2"
        Me.DockContainerItem2.Text = "Files"
        '
        'DockContainerItem1
        '
        Me.DockContainerItem1.Control = Me.PanelDockContainer1
        Me.DockContainerItem1.Name = "DockContainerItem1"
        Me.DockContainerItem1.Text = "References"
        '
        'DockSite1
        '
        Me.DockSite1.AccessibleRole = System.Windows.Forms.AccessibleRole.Window
        Me.DockSite1.Dock = System.Windows.Forms.DockStyle.Left
        Me.DockSite1.DocumentDockContainer = New DevComponents.DotNetBar.DocumentDockContainer
        Me.DockSite1.Location = New System.Drawing.Point(0, 0)
        Me.DockSite1.Name = "DockSite1"
        Me.DockSite1.Size = New System.Drawing.Size(0, 535)
        Me.DockSite1.TabIndex = 9
        Me.DockSite1.TabStop = False
        '
        'DockSite2
        '
        Me.DockSite2.AccessibleRole = System.Windows.Forms.AccessibleRole.Window
        Me.DockSite2.Dock = System.Windows.Forms.DockStyle.Right
        Me.DockSite2.DocumentDockContainer = New DevComponents.DotNetBar.DocumentDockContainer
        Me.DockSite2.Location = New System.Drawing.Point(806, 0)
        Me.DockSite2.Name = "DockSite2"
        Me.DockSite2.Size = New System.Drawing.Size(0, 535)
        Me.DockSite2.TabIndex = 10
        Me.DockSite2.TabStop = False
        '
        'DockSite8
        '
        Me.DockSite8.AccessibleRole = System.Windows.Forms.AccessibleRole.Window
        Me.DockSite8.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.DockSite8.Location = New System.Drawing.Point(0, 535)
        Me.DockSite8.Name = "DockSite8"
        Me.DockSite8.Size = New System.Drawing.Size(806, 0)
        Me.DockSite8.TabIndex = 16
        Me.DockSite8.TabStop = False
        '
        'DockSite5
        '
        Me.DockSite5.AccessibleRole = System.Windows.Forms.AccessibleRole.Window
        Me.DockSite5.Dock = System.Windows.Forms.DockStyle.Left
        Me.DockSite5.Location = New System.Drawing.Point(0, 0)
        Me.DockSite5.Name = "DockSite5"
        Me.DockSite5.Size = New System.Drawing.Size(0, 535)
        Me.DockSite5.TabIndex = 13
        Me.DockSite5.TabStop = False
        '
        'DockSite6
        '
        Me.DockSite6.AccessibleRole = System.Windows.Forms.AccessibleRole.Window
        Me.DockSite6.Dock = System.Windows.Forms.DockStyle.Right
        Me.DockSite6.Location = New System.Drawing.Point(806, 0)
        Me.DockSite6.Name = "DockSite6"
        Me.DockSite6.Size = New System.Drawing.Size(0, 535)
        Me.DockSite6.TabIndex = 14
        Me.DockSite6.TabStop = False
        '
        'DockSite7
        '
        Me.DockSite7.AccessibleRole = System.Windows.Forms.AccessibleRole.Window
        Me.DockSite7.Dock = System.Windows.Forms.DockStyle.Top
        Me.DockSite7.Location = New System.Drawing.Point(0, 0)
        Me.DockSite7.Name = "DockSite7"
        Me.DockSite7.Size = New System.Drawing.Size(806, 0)
        Me.DockSite7.TabIndex = 15
        Me.DockSite7.TabStop = False
        '
        'DockSite3
        '
        Me.DockSite3.AccessibleRole = System.Windows.Forms.AccessibleRole.Window
        Me.DockSite3.Dock = System.Windows.Forms.DockStyle.Top
        Me.DockSite3.DocumentDockContainer = New DevComponents.DotNetBar.DocumentDockContainer
        Me.DockSite3.Location = New System.Drawing.Point(0, 0)
        Me.DockSite3.Name = "DockSite3"
        Me.DockSite3.Size = New System.Drawing.Size(806, 0)
        Me.DockSite3.TabIndex = 11
        Me.DockSite3.TabStop = False
        '
        'typeMemberDropDownList
        '
        Me.typeMemberDropDownList.Dock = System.Windows.Forms.DockStyle.Top
        Me.typeMemberDropDownList.Location = New System.Drawing.Point(0, 0)
        Me.typeMemberDropDownList.Name = "typeMemberDropDownList"
        Me.typeMemberDropDownList.Size = New System.Drawing.Size(806, 25)
        Me.typeMemberDropDownList.SyntaxEditor = Me.SyntaxEditorMain
        Me.typeMemberDropDownList.TabIndex = 20
        Me.typeMemberDropDownList.TabStop = False
        Me.typeMemberDropDownList.Text = "label1"
        '
        'DockContainerItem5
        '
        Me.DockContainerItem5.Name = "DockContainerItem5"
        Me.DockContainerItem5.Text = "DockContainerItem5"
        '
        'EditDotNet
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.typeMemberDropDownList)
        Me.Controls.Add(Me.Start)
        Me.Controls.Add(Me.DockSite3)
        Me.Controls.Add(Me.DockSite4)
        Me.Controls.Add(Me.DockSite1)
        Me.Controls.Add(Me.DockSite2)
        Me.Controls.Add(Me.DockSite5)
        Me.Controls.Add(Me.DockSite6)
        Me.Controls.Add(Me.DockSite7)
        Me.Controls.Add(Me.DockSite8)
        Me.Name = "EditDotNet"
        Me.Size = New System.Drawing.Size(806, 535)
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
        Me.Controls.SetChildIndex(Me.Start, 0)
        Me.Controls.SetChildIndex(Me.typeMemberDropDownList, 0)
        Me.PanelExitInput.ResumeLayout(False)
        Me.PanelExitInput.PerformLayout()
        Me.Start.ResumeLayout(False)
        Me.DockSite4.ResumeLayout(False)
        CType(Me.BarStatus, System.ComponentModel.ISupportInitialize).EndInit()
        Me.BarStatus.ResumeLayout(False)
        Me.PanelDockContainer3.ResumeLayout(False)
        Me.PanelDockContainer2.ResumeLayout(False)
        Me.PanelDockContainer1.ResumeLayout(False)
        Me.PanelDockContainer1.PerformLayout()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Start As DevComponents.DotNetBar.RibbonBarMergeContainer
    Friend WithEvents DotNetBarManager1 As DevComponents.DotNetBar.DotNetBarManager
    Friend WithEvents DockSite4 As DevComponents.DotNetBar.DockSite
    Friend WithEvents BarStatus As DevComponents.DotNetBar.Bar
    Friend WithEvents PanelDockContainer3 As DevComponents.DotNetBar.PanelDockContainer
    Friend WithEvents DockContainerItem3 As DevComponents.DotNetBar.DockContainerItem
    Friend WithEvents DockSite1 As DevComponents.DotNetBar.DockSite
    Friend WithEvents DockSite2 As DevComponents.DotNetBar.DockSite
    Friend WithEvents PanelDockContainer2 As DevComponents.DotNetBar.PanelDockContainer
    Friend WithEvents xsdDocumentOutlineTreeView As System.Windows.Forms.TreeView
    Friend WithEvents PanelDockContainer1 As DevComponents.DotNetBar.PanelDockContainer
    Friend WithEvents DockContainerItem1 As DevComponents.DotNetBar.DockContainerItem
    Friend WithEvents DockContainerItem2 As DevComponents.DotNetBar.DockContainerItem
    Friend WithEvents DockSite3 As DevComponents.DotNetBar.DockSite
    Friend WithEvents DockSite8 As DevComponents.DotNetBar.DockSite
    Friend WithEvents DockSite5 As DevComponents.DotNetBar.DockSite
    Friend WithEvents DockSite6 As DevComponents.DotNetBar.DockSite
    Friend WithEvents DockSite7 As DevComponents.DotNetBar.DockSite
    Friend WithEvents RibbonBar1 As DevComponents.DotNetBar.RibbonBar
    Friend WithEvents ButtonItemRun As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ButtonItemCreateExe As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents ListViewReferences As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader4 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ToolStripButtonRemoveRef As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripDropDownButton1 As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents FileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ByNameToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents typeMemberDropDownList As ActiproSoftware.SyntaxEditor.Addons.DotNet.Dom.TypeMemberDropDownList
    Friend WithEvents DockContainerItem5 As DevComponents.DotNetBar.DockContainerItem
    Friend WithEvents UserControlErrorList1 As UserControlErrorList
End Class
