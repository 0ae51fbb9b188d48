Partial Class UserControlSQLExplorer
    Inherits System.Windows.Forms.UserControl

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(UserControlSQLExplorer))
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.ContextMenuStripTask = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ExecuteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.AddCurrentScriptToolStripMenuItemToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AddNewToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EditInEditorToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DeleteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator11 = New System.Windows.Forms.ToolStripSeparator()
        Me.PropertyToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.WriteToXMLToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ReadFromXMLToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ContextMenuStripTree = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ConnectServerToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DisconnectServerToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RefreshToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator()
        Me.InsertSelectScripttToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.InsertCmdletFragmentToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripSeparator()
        Me.SetPSPathToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ForceToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.imageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.DataGridViewXTask = New System.Windows.Forms.DataGridView()
        Me.ColumnIcon = New System.Windows.Forms.DataGridViewImageColumn()
        Me.colName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColDescription = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colGUID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colScript = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.FolderGUID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.BarMain = New DevComponents.DotNetBar.Bar()
        Me.ButtonItemConnect = New DevComponents.DotNetBar.ButtonItem()
        Me.ButtonItemDisconnect = New DevComponents.DotNetBar.ButtonItem()
        Me.ButtonItemRefresh = New DevComponents.DotNetBar.ButtonItem()
        Me.ButtonItemStopBatchRun = New DevComponents.DotNetBar.ButtonItem()
        Me.ButtonItemConfiguration = New DevComponents.DotNetBar.ButtonItem()
        Me.ToolStripButtonHelp = New DevComponents.DotNetBar.ButtonItem()
        Me.OpenFileDialogsScript = New System.Windows.Forms.OpenFileDialog()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.ExpandablePanel1 = New DevComponents.DotNetBar.ExpandablePanel()
        Me.PropertyGridMain = New PSP.ReadOnlyPropertyGrid()
        Me.ExpandableSplitter1 = New DevComponents.DotNetBar.ExpandableSplitter()
        Me.ExpandableSplitter2 = New DevComponents.DotNetBar.ExpandableSplitter()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.ExpandablePanel2 = New DevComponents.DotNetBar.ExpandablePanel()
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
        Me.AdvTreeObject = New DevComponents.AdvTree.AdvTree()
        Me.ElementStyle1 = New DevComponents.DotNetBar.ElementStyle()
        Me.Node4 = New DevComponents.AdvTree.Node()
        Me.Node5 = New DevComponents.AdvTree.Node()
        Me.Node6 = New DevComponents.AdvTree.Node()
        Me.TimerTooltip = New System.Windows.Forms.Timer(Me.components)
        Me.BackgroundWorker1 = New System.ComponentModel.BackgroundWorker()
        Me.ContextMenuStripTask.SuspendLayout()
        Me.ContextMenuStripTree.SuspendLayout()
        CType(Me.DataGridViewXTask, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BarMain, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.ExpandablePanel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.ExpandablePanel2.SuspendLayout()
        CType(Me.AdvTreeObject, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ContextMenuStripTask
        '
        Me.ContextMenuStripTask.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ExecuteToolStripMenuItem, Me.ToolStripSeparator1, Me.AddCurrentScriptToolStripMenuItemToolStripMenuItem, Me.AddNewToolStripMenuItem, Me.EditInEditorToolStripMenuItem, Me.DeleteToolStripMenuItem, Me.ToolStripSeparator11, Me.PropertyToolStripMenuItem, Me.WriteToXMLToolStripMenuItem, Me.ReadFromXMLToolStripMenuItem})
        Me.ContextMenuStripTask.Name = "ContextMenuStrip1"
        Me.ContextMenuStripTask.Size = New System.Drawing.Size(195, 192)
        '
        'ExecuteToolStripMenuItem
        '
        Me.ExecuteToolStripMenuItem.Enabled = False
        Me.ExecuteToolStripMenuItem.Image = My.Resources.Resources.media_play
        Me.ExecuteToolStripMenuItem.Name = "ExecuteToolStripMenuItem"
        Me.ExecuteToolStripMenuItem.ShortcutKeys = CType(((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Alt) _
            Or System.Windows.Forms.Keys.E), System.Windows.Forms.Keys)
        Me.ExecuteToolStripMenuItem.Size = New System.Drawing.Size(194, 22)
        Me.ExecuteToolStripMenuItem.Text = "E&xecute"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(191, 6)
        '
        'AddCurrentScriptToolStripMenuItemToolStripMenuItem
        '
        Me.AddCurrentScriptToolStripMenuItemToolStripMenuItem.Name = "AddCurrentScriptToolStripMenuItemToolStripMenuItem"
        Me.AddCurrentScriptToolStripMenuItemToolStripMenuItem.Size = New System.Drawing.Size(194, 22)
        Me.AddCurrentScriptToolStripMenuItemToolStripMenuItem.Text = "Add Script From &Editor"
        '
        'AddNewToolStripMenuItem
        '
        Me.AddNewToolStripMenuItem.Name = "AddNewToolStripMenuItem"
        Me.AddNewToolStripMenuItem.Size = New System.Drawing.Size(194, 22)
        Me.AddNewToolStripMenuItem.Text = "&Add Script From File..."
        '
        'EditInEditorToolStripMenuItem
        '
        Me.EditInEditorToolStripMenuItem.Image = CType(resources.GetObject("EditInEditorToolStripMenuItem.Image"), System.Drawing.Image)
        Me.EditInEditorToolStripMenuItem.Name = "EditInEditorToolStripMenuItem"
        Me.EditInEditorToolStripMenuItem.Size = New System.Drawing.Size(194, 22)
        Me.EditInEditorToolStripMenuItem.Text = "Edit..."
        '
        'DeleteToolStripMenuItem
        '
        Me.DeleteToolStripMenuItem.Image = CType(resources.GetObject("DeleteToolStripMenuItem.Image"), System.Drawing.Image)
        Me.DeleteToolStripMenuItem.Name = "DeleteToolStripMenuItem"
        Me.DeleteToolStripMenuItem.ShortcutKeys = System.Windows.Forms.Keys.Delete
        Me.DeleteToolStripMenuItem.Size = New System.Drawing.Size(194, 22)
        Me.DeleteToolStripMenuItem.Text = "Remove"
        '
        'ToolStripSeparator11
        '
        Me.ToolStripSeparator11.Name = "ToolStripSeparator11"
        Me.ToolStripSeparator11.Size = New System.Drawing.Size(191, 6)
        '
        'PropertyToolStripMenuItem
        '
        Me.PropertyToolStripMenuItem.Image = My.Resources.Resources.properties
        Me.PropertyToolStripMenuItem.Name = "PropertyToolStripMenuItem"
        Me.PropertyToolStripMenuItem.Size = New System.Drawing.Size(194, 22)
        Me.PropertyToolStripMenuItem.Text = "Configuration..."
        '
        'WriteToXMLToolStripMenuItem
        '
        Me.WriteToXMLToolStripMenuItem.Name = "WriteToXMLToolStripMenuItem"
        Me.WriteToXMLToolStripMenuItem.Size = New System.Drawing.Size(194, 22)
        Me.WriteToXMLToolStripMenuItem.Text = "Write to XML"
        Me.WriteToXMLToolStripMenuItem.Visible = False
        '
        'ReadFromXMLToolStripMenuItem
        '
        Me.ReadFromXMLToolStripMenuItem.Name = "ReadFromXMLToolStripMenuItem"
        Me.ReadFromXMLToolStripMenuItem.Size = New System.Drawing.Size(194, 22)
        Me.ReadFromXMLToolStripMenuItem.Text = "Read from XML"
        Me.ReadFromXMLToolStripMenuItem.Visible = False
        '
        'ContextMenuStripTree
        '
        Me.ContextMenuStripTree.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ConnectServerToolStripMenuItem, Me.DisconnectServerToolStripMenuItem, Me.RefreshToolStripMenuItem, Me.ToolStripMenuItem1, Me.InsertSelectScripttToolStripMenuItem, Me.InsertCmdletFragmentToolStripMenuItem, Me.ToolStripMenuItem2, Me.SetPSPathToolStripMenuItem, Me.ForceToolStripMenuItem})
        Me.ContextMenuStripTree.Name = "ContextMenuStrip1"
        Me.ContextMenuStripTree.Size = New System.Drawing.Size(277, 192)
        '
        'ConnectServerToolStripMenuItem
        '
        Me.ConnectServerToolStripMenuItem.Enabled = False
        Me.ConnectServerToolStripMenuItem.Image = My.Resources.Resources.server_connect
        Me.ConnectServerToolStripMenuItem.Name = "ConnectServerToolStripMenuItem"
        Me.ConnectServerToolStripMenuItem.Size = New System.Drawing.Size(276, 22)
        Me.ConnectServerToolStripMenuItem.Text = "Connect Server"
        '
        'DisconnectServerToolStripMenuItem
        '
        Me.DisconnectServerToolStripMenuItem.Enabled = False
        Me.DisconnectServerToolStripMenuItem.Image = My.Resources.Resources.server_disconnect
        Me.DisconnectServerToolStripMenuItem.Name = "DisconnectServerToolStripMenuItem"
        Me.DisconnectServerToolStripMenuItem.Size = New System.Drawing.Size(276, 22)
        Me.DisconnectServerToolStripMenuItem.Text = "Disconnect Server"
        '
        'RefreshToolStripMenuItem
        '
        Me.RefreshToolStripMenuItem.Enabled = False
        Me.RefreshToolStripMenuItem.Image = My.Resources.Resources.folder_refresh
        Me.RefreshToolStripMenuItem.Name = "RefreshToolStripMenuItem"
        Me.RefreshToolStripMenuItem.Size = New System.Drawing.Size(276, 22)
        Me.RefreshToolStripMenuItem.Text = "Refresh"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(273, 6)
        '
        'InsertSelectScripttToolStripMenuItem
        '
        Me.InsertSelectScripttToolStripMenuItem.Enabled = False
        Me.InsertSelectScripttToolStripMenuItem.Image = My.Resources.Resources.document_into
        Me.InsertSelectScripttToolStripMenuItem.Name = "InsertSelectScripttToolStripMenuItem"
        Me.InsertSelectScripttToolStripMenuItem.Size = New System.Drawing.Size(276, 22)
        Me.InsertSelectScripttToolStripMenuItem.Text = "Insert Get-Item assignment in Editor"
        '
        'InsertCmdletFragmentToolStripMenuItem
        '
        Me.InsertCmdletFragmentToolStripMenuItem.Enabled = False
        Me.InsertCmdletFragmentToolStripMenuItem.Image = My.Resources.Resources.console1
        Me.InsertCmdletFragmentToolStripMenuItem.Name = "InsertCmdletFragmentToolStripMenuItem"
        Me.InsertCmdletFragmentToolStripMenuItem.Size = New System.Drawing.Size(276, 22)
        Me.InsertCmdletFragmentToolStripMenuItem.Text = "Insert Get-Item assignment in Console"
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(273, 6)
        '
        'SetPSPathToolStripMenuItem
        '
        Me.SetPSPathToolStripMenuItem.Enabled = False
        Me.SetPSPathToolStripMenuItem.Image = My.Resources.Resources.console1
        Me.SetPSPathToolStripMenuItem.Name = "SetPSPathToolStripMenuItem"
        Me.SetPSPathToolStripMenuItem.Size = New System.Drawing.Size(276, 22)
        Me.SetPSPathToolStripMenuItem.Text = "Set Location in Console"
        '
        'ForceToolStripMenuItem
        '
        Me.ForceToolStripMenuItem.CheckOnClick = True
        Me.ForceToolStripMenuItem.Name = "ForceToolStripMenuItem"
        Me.ForceToolStripMenuItem.Size = New System.Drawing.Size(276, 22)
        Me.ForceToolStripMenuItem.Text = "Show System Objects"
        '
        'imageList1
        '
        Me.imageList1.ImageStream = CType(resources.GetObject("imageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.imageList1.Images.SetKeyName(0, "folder.png")
        Me.imageList1.Images.SetKeyName(1, "document.png")
        Me.imageList1.Images.SetKeyName(2, "data.png")
        Me.imageList1.Images.SetKeyName(3, "window_application_enterprise.png")
        Me.imageList1.Images.SetKeyName(4, "console.png")
        '
        'DataGridViewXTask
        '
        Me.DataGridViewXTask.AllowUserToAddRows = False
        Me.DataGridViewXTask.AllowUserToDeleteRows = False
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridViewXTask.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle2
        Me.DataGridViewXTask.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridViewXTask.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ColumnIcon, Me.colName, Me.ColDescription, Me.colGUID, Me.colScript, Me.FolderGUID})
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle5.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle5.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle5.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle5.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle5.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DataGridViewXTask.DefaultCellStyle = DataGridViewCellStyle5
        Me.DataGridViewXTask.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DataGridViewXTask.GridColor = System.Drawing.Color.FromArgb(CType(CType(208, Byte), Integer), CType(CType(215, Byte), Integer), CType(CType(229, Byte), Integer))
        Me.DataGridViewXTask.Location = New System.Drawing.Point(0, 20)
        Me.DataGridViewXTask.MultiSelect = False
        Me.DataGridViewXTask.Name = "DataGridViewXTask"
        Me.DataGridViewXTask.ReadOnly = True
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridViewXTask.RowHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.DataGridViewXTask.RowHeadersVisible = False
        Me.DataGridViewXTask.RowTemplate.ContextMenuStrip = Me.ContextMenuStripTask
        Me.DataGridViewXTask.RowTemplate.DefaultCellStyle.SelectionBackColor = System.Drawing.SystemColors.Highlight
        Me.DataGridViewXTask.RowTemplate.DefaultCellStyle.SelectionForeColor = System.Drawing.Color.White
        Me.DataGridViewXTask.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DataGridViewXTask.Size = New System.Drawing.Size(273, 80)
        Me.DataGridViewXTask.TabIndex = 3
        '
        'ColumnIcon
        '
        Me.ColumnIcon.HeaderText = My.Resources.Messages.txtTrial1
        Me.ColumnIcon.Name = "ColumnIcon"
        Me.ColumnIcon.ReadOnly = True
        Me.ColumnIcon.Width = 25
        '
        'colName
        '
        Me.colName.HeaderText = "Name"
        Me.colName.Name = "colName"
        Me.colName.ReadOnly = True
        Me.colName.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        '
        'ColDescription
        '
        Me.ColDescription.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.ColDescription.HeaderText = "Description"
        Me.ColDescription.Name = "ColDescription"
        Me.ColDescription.ReadOnly = True
        Me.ColDescription.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        '
        'colGUID
        '
        Me.colGUID.HeaderText = "GUID"
        Me.colGUID.Name = "colGUID"
        Me.colGUID.ReadOnly = True
        Me.colGUID.Visible = False
        '
        'colScript
        '
        Me.colScript.HeaderText = "Script"
        Me.colScript.Name = "colScript"
        Me.colScript.ReadOnly = True
        Me.colScript.Visible = False
        '
        'FolderGUID
        '
        Me.FolderGUID.HeaderText = "FolderGUID"
        Me.FolderGUID.Name = "FolderGUID"
        Me.FolderGUID.ReadOnly = True
        Me.FolderGUID.Visible = False
        '
        'BarMain
        '
        Me.BarMain.AntiAlias = True
        Me.BarMain.Dock = System.Windows.Forms.DockStyle.Top
        Me.BarMain.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.BarMain.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ButtonItemConnect, Me.ButtonItemDisconnect, Me.ButtonItemRefresh, Me.ButtonItemStopBatchRun, Me.ButtonItemConfiguration, Me.ToolStripButtonHelp})
        Me.BarMain.Location = New System.Drawing.Point(0, 0)
        Me.BarMain.Name = "BarMain"
        Me.BarMain.Size = New System.Drawing.Size(273, 25)
        Me.BarMain.Stretch = True
        Me.BarMain.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.BarMain.TabIndex = 10
        Me.BarMain.TabStop = False
        Me.BarMain.Text = "Bar1"
        '
        'ButtonItemConnect
        '
        Me.ButtonItemConnect.Image = My.Resources.Resources.server_connect
        Me.ButtonItemConnect.Name = "ButtonItemConnect"
        Me.ButtonItemConnect.Text = "Connect"
        Me.ButtonItemConnect.Tooltip = "Connect all server instances"
        '
        'ButtonItemDisconnect
        '
        Me.ButtonItemDisconnect.Image = My.Resources.Resources.server_disconnect
        Me.ButtonItemDisconnect.Name = "ButtonItemDisconnect"
        Me.ButtonItemDisconnect.Text = "Disconnect"
        Me.ButtonItemDisconnect.Tooltip = "Disconnect all server instances"
        '
        'ButtonItemRefresh
        '
        Me.ButtonItemRefresh.Enabled = False
        Me.ButtonItemRefresh.Image = My.Resources.Resources.folder_refresh
        Me.ButtonItemRefresh.Name = "ButtonItemRefresh"
        Me.ButtonItemRefresh.Text = "Refresh All"
        Me.ButtonItemRefresh.Tooltip = "Refresh all expand nodes"
        '
        'ButtonItemStopBatchRun
        '
        Me.ButtonItemStopBatchRun.Enabled = False
        Me.ButtonItemStopBatchRun.Image = My.Resources.Resources.stop_16
        Me.ButtonItemStopBatchRun.Name = "ButtonItemStopBatchRun"
        Me.ButtonItemStopBatchRun.Text = "Stop"
        Me.ButtonItemStopBatchRun.Tooltip = "Stop refresh or executing folder task"
        '
        'ButtonItemConfiguration
        '
        Me.ButtonItemConfiguration.Image = My.Resources.Resources.properties
        Me.ButtonItemConfiguration.Name = "ButtonItemConfiguration"
        Me.ButtonItemConfiguration.Text = "Configuration"
        Me.ButtonItemConfiguration.Tooltip = "Configuration"
        '
        'ToolStripButtonHelp
        '
        Me.ToolStripButtonHelp.Image = My.Resources.Resources.help2
        Me.ToolStripButtonHelp.ImageFixedSize = New System.Drawing.Size(16, 16)
        Me.ToolStripButtonHelp.ItemAlignment = DevComponents.DotNetBar.eItemAlignment.Far
        Me.ToolStripButtonHelp.Name = "ToolStripButtonHelp"
        '
        'OpenFileDialogsScript
        '
        Me.OpenFileDialogsScript.FileName = "OpenFileDialog1"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.ExpandablePanel1)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 242)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(273, 100)
        Me.Panel1.TabIndex = 13
        '
        'ExpandablePanel1
        '
        Me.ExpandablePanel1.CanvasColor = System.Drawing.SystemColors.Control
        Me.ExpandablePanel1.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.ExpandablePanel1.Controls.Add(Me.PropertyGridMain)
        Me.ExpandablePanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ExpandablePanel1.ExpandButtonVisible = False
        Me.ExpandablePanel1.Location = New System.Drawing.Point(0, 0)
        Me.ExpandablePanel1.Name = "ExpandablePanel1"
        Me.ExpandablePanel1.Size = New System.Drawing.Size(273, 100)
        Me.ExpandablePanel1.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.ExpandablePanel1.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        Me.ExpandablePanel1.Style.BackColor2.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground2
        Me.ExpandablePanel1.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.ExpandablePanel1.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.BarDockedBorder
        Me.ExpandablePanel1.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.ItemText
        Me.ExpandablePanel1.Style.GradientAngle = 90
        Me.ExpandablePanel1.TabIndex = 0
        Me.ExpandablePanel1.TitleHeight = 20
        Me.ExpandablePanel1.TitleStyle.Alignment = System.Drawing.StringAlignment.Center
        Me.ExpandablePanel1.TitleStyle.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        Me.ExpandablePanel1.TitleStyle.BackColor2.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground2
        Me.ExpandablePanel1.TitleStyle.Border = DevComponents.DotNetBar.eBorderType.RaisedInner
        Me.ExpandablePanel1.TitleStyle.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.ExpandablePanel1.TitleStyle.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.ExpandablePanel1.TitleStyle.GradientAngle = 90
        Me.ExpandablePanel1.TitleText = "Properties"
        '
        'PropertyGridMain
        '
        Me.PropertyGridMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PropertyGridMain.HelpVisible = False
        Me.PropertyGridMain.Location = New System.Drawing.Point(0, 20)
        Me.PropertyGridMain.Name = "PropertyGridMain"
        Me.PropertyGridMain.PropertySort = System.Windows.Forms.PropertySort.Alphabetical
        Me.PropertyGridMain.ReadOnly = True
        Me.PropertyGridMain.Size = New System.Drawing.Size(273, 80)
        Me.PropertyGridMain.TabIndex = 12
        Me.PropertyGridMain.ToolbarVisible = False
        '
        'ExpandableSplitter1
        '
        Me.ExpandableSplitter1.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(101, Byte), Integer), CType(CType(147, Byte), Integer), CType(CType(207, Byte), Integer))
        Me.ExpandableSplitter1.BackColor2SchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.ExpandableSplitter1.BackColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        Me.ExpandableSplitter1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ExpandableSplitter1.ExpandableControl = Me.Panel1
        Me.ExpandableSplitter1.ExpandFillColor = System.Drawing.Color.FromArgb(CType(CType(101, Byte), Integer), CType(CType(147, Byte), Integer), CType(CType(207, Byte), Integer))
        Me.ExpandableSplitter1.ExpandFillColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.ExpandableSplitter1.ExpandLineColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.ExpandableSplitter1.ExpandLineColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.ItemText
        Me.ExpandableSplitter1.GripDarkColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.ExpandableSplitter1.GripDarkColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.ItemText
        Me.ExpandableSplitter1.GripLightColor = System.Drawing.Color.FromArgb(CType(CType(227, Byte), Integer), CType(CType(239, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ExpandableSplitter1.GripLightColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.BarBackground
        Me.ExpandableSplitter1.HotBackColor = System.Drawing.Color.FromArgb(CType(CType(252, Byte), Integer), CType(CType(151, Byte), Integer), CType(CType(61, Byte), Integer))
        Me.ExpandableSplitter1.HotBackColor2 = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(184, Byte), Integer), CType(CType(94, Byte), Integer))
        Me.ExpandableSplitter1.HotBackColor2SchemePart = DevComponents.DotNetBar.eColorSchemePart.ItemPressedBackground2
        Me.ExpandableSplitter1.HotBackColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.ItemPressedBackground
        Me.ExpandableSplitter1.HotExpandFillColor = System.Drawing.Color.FromArgb(CType(CType(101, Byte), Integer), CType(CType(147, Byte), Integer), CType(CType(207, Byte), Integer))
        Me.ExpandableSplitter1.HotExpandFillColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.ExpandableSplitter1.HotExpandLineColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.ExpandableSplitter1.HotExpandLineColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.ItemText
        Me.ExpandableSplitter1.HotGripDarkColor = System.Drawing.Color.FromArgb(CType(CType(101, Byte), Integer), CType(CType(147, Byte), Integer), CType(CType(207, Byte), Integer))
        Me.ExpandableSplitter1.HotGripDarkColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.ExpandableSplitter1.HotGripLightColor = System.Drawing.Color.FromArgb(CType(CType(227, Byte), Integer), CType(CType(239, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ExpandableSplitter1.HotGripLightColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.BarBackground
        Me.ExpandableSplitter1.Location = New System.Drawing.Point(0, 236)
        Me.ExpandableSplitter1.Name = "ExpandableSplitter1"
        Me.ExpandableSplitter1.Size = New System.Drawing.Size(273, 6)
        Me.ExpandableSplitter1.Style = DevComponents.DotNetBar.eSplitterStyle.Office2007
        Me.ExpandableSplitter1.TabIndex = 14
        Me.ExpandableSplitter1.TabStop = False
        '
        'ExpandableSplitter2
        '
        Me.ExpandableSplitter2.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(101, Byte), Integer), CType(CType(147, Byte), Integer), CType(CType(207, Byte), Integer))
        Me.ExpandableSplitter2.BackColor2SchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.ExpandableSplitter2.BackColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        Me.ExpandableSplitter2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ExpandableSplitter2.ExpandableControl = Me.Panel2
        Me.ExpandableSplitter2.ExpandFillColor = System.Drawing.Color.FromArgb(CType(CType(101, Byte), Integer), CType(CType(147, Byte), Integer), CType(CType(207, Byte), Integer))
        Me.ExpandableSplitter2.ExpandFillColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.ExpandableSplitter2.ExpandLineColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.ExpandableSplitter2.ExpandLineColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.ItemText
        Me.ExpandableSplitter2.GripDarkColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.ExpandableSplitter2.GripDarkColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.ItemText
        Me.ExpandableSplitter2.GripLightColor = System.Drawing.Color.FromArgb(CType(CType(227, Byte), Integer), CType(CType(239, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ExpandableSplitter2.GripLightColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.BarBackground
        Me.ExpandableSplitter2.HotBackColor = System.Drawing.Color.FromArgb(CType(CType(252, Byte), Integer), CType(CType(151, Byte), Integer), CType(CType(61, Byte), Integer))
        Me.ExpandableSplitter2.HotBackColor2 = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(184, Byte), Integer), CType(CType(94, Byte), Integer))
        Me.ExpandableSplitter2.HotBackColor2SchemePart = DevComponents.DotNetBar.eColorSchemePart.ItemPressedBackground2
        Me.ExpandableSplitter2.HotBackColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.ItemPressedBackground
        Me.ExpandableSplitter2.HotExpandFillColor = System.Drawing.Color.FromArgb(CType(CType(101, Byte), Integer), CType(CType(147, Byte), Integer), CType(CType(207, Byte), Integer))
        Me.ExpandableSplitter2.HotExpandFillColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.ExpandableSplitter2.HotExpandLineColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.ExpandableSplitter2.HotExpandLineColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.ItemText
        Me.ExpandableSplitter2.HotGripDarkColor = System.Drawing.Color.FromArgb(CType(CType(101, Byte), Integer), CType(CType(147, Byte), Integer), CType(CType(207, Byte), Integer))
        Me.ExpandableSplitter2.HotGripDarkColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.ExpandableSplitter2.HotGripLightColor = System.Drawing.Color.FromArgb(CType(CType(227, Byte), Integer), CType(CType(239, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ExpandableSplitter2.HotGripLightColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.BarBackground
        Me.ExpandableSplitter2.Location = New System.Drawing.Point(0, 342)
        Me.ExpandableSplitter2.Name = "ExpandableSplitter2"
        Me.ExpandableSplitter2.Size = New System.Drawing.Size(273, 6)
        Me.ExpandableSplitter2.Style = DevComponents.DotNetBar.eSplitterStyle.Office2007
        Me.ExpandableSplitter2.TabIndex = 15
        Me.ExpandableSplitter2.TabStop = False
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.ExpandablePanel2)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel2.Location = New System.Drawing.Point(0, 348)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(273, 100)
        Me.Panel2.TabIndex = 16
        '
        'ExpandablePanel2
        '
        Me.ExpandablePanel2.CanvasColor = System.Drawing.SystemColors.Control
        Me.ExpandablePanel2.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.ExpandablePanel2.Controls.Add(Me.DataGridViewXTask)
        Me.ExpandablePanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ExpandablePanel2.ExpandButtonVisible = False
        Me.ExpandablePanel2.Location = New System.Drawing.Point(0, 0)
        Me.ExpandablePanel2.Name = "ExpandablePanel2"
        Me.ExpandablePanel2.Size = New System.Drawing.Size(273, 100)
        Me.ExpandablePanel2.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.ExpandablePanel2.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        Me.ExpandablePanel2.Style.BackColor2.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground2
        Me.ExpandablePanel2.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.ExpandablePanel2.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.BarDockedBorder
        Me.ExpandablePanel2.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.ItemText
        Me.ExpandablePanel2.Style.GradientAngle = 90
        Me.ExpandablePanel2.TabIndex = 0
        Me.ExpandablePanel2.TitleHeight = 20
        Me.ExpandablePanel2.TitleStyle.Alignment = System.Drawing.StringAlignment.Center
        Me.ExpandablePanel2.TitleStyle.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        Me.ExpandablePanel2.TitleStyle.BackColor2.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground2
        Me.ExpandablePanel2.TitleStyle.Border = DevComponents.DotNetBar.eBorderType.RaisedInner
        Me.ExpandablePanel2.TitleStyle.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.ExpandablePanel2.TitleStyle.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.ExpandablePanel2.TitleStyle.GradientAngle = 90
        Me.ExpandablePanel2.TitleText = "Folder Tasks"
        '
        'AdvTreeObject
        '
        Me.AdvTreeObject.AccessibleRole = System.Windows.Forms.AccessibleRole.Outline
        Me.AdvTreeObject.AllowDrop = True
        Me.AdvTreeObject.AllowUserToResizeColumns = False
        Me.AdvTreeObject.BackColor = System.Drawing.SystemColors.Window
        Me.AdvTreeObject.BackgroundStyle.Class = "TreeBorderKey"
        Me.AdvTreeObject.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.AdvTreeObject.ColumnsVisible = False
        Me.AdvTreeObject.ContextMenuStrip = Me.ContextMenuStripTree
        Me.AdvTreeObject.Dock = System.Windows.Forms.DockStyle.Fill
        Me.AdvTreeObject.DragDropEnabled = False
        Me.AdvTreeObject.DragDropNodeCopyEnabled = False
        Me.AdvTreeObject.ExpandButtonType = DevComponents.AdvTree.eExpandButtonType.Triangle
        Me.AdvTreeObject.GridColumnLines = False
        Me.AdvTreeObject.ImageList = Me.imageList1
        Me.AdvTreeObject.LicenseKey = "<ADVTREE-LICENSE-KEY>"
        Me.AdvTreeObject.Location = New System.Drawing.Point(0, 25)
        Me.AdvTreeObject.Name = "AdvTreeObject"
        Me.AdvTreeObject.NodeStyle = Me.ElementStyle1
        Me.AdvTreeObject.PathSeparator = ";"
        Me.AdvTreeObject.Size = New System.Drawing.Size(273, 211)
        Me.AdvTreeObject.Styles.Add(Me.ElementStyle1)
        Me.AdvTreeObject.TabIndex = 17
        Me.AdvTreeObject.Text = "AdvTree1"
        '
        'ElementStyle1
        '
        Me.ElementStyle1.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ElementStyle1.Name = "ElementStyle1"
        Me.ElementStyle1.TextColor = System.Drawing.SystemColors.ControlText
        '
        'Node4
        '
        Me.Node4.Name = "Node4"
        '
        'Node5
        '
        Me.Node5.Expanded = True
        Me.Node5.Name = "Node5"
        '
        'Node6
        '
        Me.Node6.Name = "Node6"
        '
        'UserControlSQLExplorer
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.AdvTreeObject)
        Me.Controls.Add(Me.ExpandableSplitter1)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.ExpandableSplitter2)
        Me.Controls.Add(Me.BarMain)
        Me.Controls.Add(Me.Panel2)
        Me.Name = "UserControlSQLExplorer"
        Me.Size = New System.Drawing.Size(273, 448)
        Me.ContextMenuStripTask.ResumeLayout(False)
        Me.ContextMenuStripTree.ResumeLayout(False)
        CType(Me.DataGridViewXTask, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BarMain, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.ExpandablePanel1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.ExpandablePanel2.ResumeLayout(False)
        CType(Me.AdvTreeObject, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
