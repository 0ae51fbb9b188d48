Partial Class TreeViewSelector
    Inherits System.Windows.Forms.UserControl

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(TreeViewSelector))
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ExpandToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator
        Me.ExecuteLocalToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ExecuteRemoteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.TrustAssuranceToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.ToolStripMenuItemDownloadCommunityScript = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItemGetShareScript = New System.Windows.Forms.ToolStripMenuItem
        Me.AddNewToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.CurrentConsoleLineToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.CurrentScriptToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ScriptFromFileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator
        Me.ContainerToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.MergeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.EditSeparator = New System.Windows.Forms.ToolStripSeparator
        Me.SubmitScriptToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.PublishNetworkToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItemEmail = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator8 = New System.Windows.Forms.ToolStripSeparator
        Me.CheckInToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.EmbedScriptToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator
        Me.CopyToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.PasteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.CutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator16 = New System.Windows.Forms.ToolStripSeparator
        Me.CopyToConsoleToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.CopyToEditorToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.EditInEditorToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.UpdateFromConsoleToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator
        Me.RenameToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.DeleteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator11 = New System.Windows.Forms.ToolStripSeparator
        Me.EditToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog
        Me.TimerTooltip = New System.Windows.Forms.Timer(Me.components)
        Me.ToolStrip1 = New DevComponents.DotNetBar.Bar
        Me.ToolStripButton1 = New DevComponents.DotNetBar.ButtonItem
        Me.ToolStripButton10 = New DevComponents.DotNetBar.ButtonItem
        Me.ToolStripButton2 = New DevComponents.DotNetBar.ButtonItem
        Me.ToolStripButton5 = New DevComponents.DotNetBar.ButtonItem
        Me.ToolStripButtonLocal = New DevComponents.DotNetBar.ButtonItem
        Me.ToolStripButtonRemote = New DevComponents.DotNetBar.ButtonItem
        Me.ToolStripButton4 = New DevComponents.DotNetBar.ButtonItem
        Me.ToolStripButton6 = New DevComponents.DotNetBar.ButtonItem
        Me.ToolStripButton7 = New DevComponents.DotNetBar.ButtonItem
        Me.ToolStripButton8 = New DevComponents.DotNetBar.ButtonItem
        Me.ToolStrip2 = New DevComponents.DotNetBar.Bar
        Me.ToolStripLabel1 = New DevComponents.DotNetBar.LabelItem
        Me.ToolStripTextBox1 = New DevComponents.DotNetBar.TextBoxItem
        Me.ToolStripButton9 = New DevComponents.DotNetBar.ButtonItem
        Me.TreeView1 = New PSP.FFTV
        Me.ContextMenuStrip1.SuspendLayout()
        CType(Me.ToolStrip1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ToolStrip2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ExpandToolStripMenuItem, Me.ToolStripSeparator3, Me.ExecuteLocalToolStripMenuItem, Me.ExecuteRemoteToolStripMenuItem, Me.TrustAssuranceToolStripMenuItem, Me.ToolStripSeparator1, Me.ToolStripMenuItemDownloadCommunityScript, Me.ToolStripMenuItemGetShareScript, Me.AddNewToolStripMenuItem, Me.MergeToolStripMenuItem, Me.EditSeparator, Me.SubmitScriptToolStripMenuItem, Me.PublishNetworkToolStripMenuItem, Me.ToolStripMenuItemEmail, Me.ToolStripSeparator8, Me.CheckInToolStripMenuItem, Me.EmbedScriptToolStripMenuItem, Me.ToolStripSeparator6, Me.CopyToolStripMenuItem, Me.PasteToolStripMenuItem, Me.CutToolStripMenuItem, Me.ToolStripSeparator16, Me.CopyToConsoleToolStripMenuItem, Me.CopyToEditorToolStripMenuItem, Me.EditInEditorToolStripMenuItem, Me.UpdateFromConsoleToolStripMenuItem, Me.ToolStripSeparator4, Me.RenameToolStripMenuItem, Me.DeleteToolStripMenuItem, Me.ToolStripSeparator11, Me.EditToolStripMenuItem})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(243, 580)
        '
        'ExpandToolStripMenuItem
        '
        Me.ExpandToolStripMenuItem.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold)
        Me.ExpandToolStripMenuItem.Name = "ExpandToolStripMenuItem"
        Me.ExpandToolStripMenuItem.Size = New System.Drawing.Size(242, 22)
        Me.ExpandToolStripMenuItem.Text = MENUITEM_EXPAND
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(239, 6)
        '
        'ExecuteLocalToolStripMenuItem
        '
        Me.ExecuteLocalToolStripMenuItem.Image = My.Resources.Resources.media_play
        Me.ExecuteLocalToolStripMenuItem.Name = "ExecuteLocalToolStripMenuItem"
        Me.ExecuteLocalToolStripMenuItem.ShortcutKeys = CType(((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Alt) _
                    Or System.Windows.Forms.Keys.E), System.Windows.Forms.Keys)
        Me.ExecuteLocalToolStripMenuItem.Size = New System.Drawing.Size(242, 22)
        Me.ExecuteLocalToolStripMenuItem.Text = "E&xecute"
        '
        'ExecuteRemoteToolStripMenuItem
        '
        Me.ExecuteRemoteToolStripMenuItem.Image = My.Resources.Resources.media_play_global
        Me.ExecuteRemoteToolStripMenuItem.Name = "ExecuteRemoteToolStripMenuItem"
        Me.ExecuteRemoteToolStripMenuItem.ShortcutKeys = CType(((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Alt) _
                    Or System.Windows.Forms.Keys.R), System.Windows.Forms.Keys)
        Me.ExecuteRemoteToolStripMenuItem.Size = New System.Drawing.Size(242, 22)
        Me.ExecuteRemoteToolStripMenuItem.Text = "Execute &Remotely..."
        '
        'TrustAssuranceToolStripMenuItem
        '
        Me.TrustAssuranceToolStripMenuItem.Image = My.Resources.Resources.certificate_view
        Me.TrustAssuranceToolStripMenuItem.Name = "TrustAssuranceToolStripMenuItem"
        Me.TrustAssuranceToolStripMenuItem.Size = New System.Drawing.Size(242, 22)
        Me.TrustAssuranceToolStripMenuItem.Text = "Unblock"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(239, 6)
        '
        'ToolStripMenuItemDownloadCommunityScript
        '
        Me.ToolStripMenuItemDownloadCommunityScript.Image = My.Resources.Resources.document_down
        Me.ToolStripMenuItemDownloadCommunityScript.Name = "ToolStripMenuItemDownloadCommunityScript"
        Me.ToolStripMenuItemDownloadCommunityScript.Size = New System.Drawing.Size(242, 22)
        Me.ToolStripMenuItemDownloadCommunityScript.Text = "Download Community Scripts..."
        '
        'ToolStripMenuItemGetShareScript
        '
        Me.ToolStripMenuItemGetShareScript.Image = My.Resources.Resources.server_to_client_16
        Me.ToolStripMenuItemGetShareScript.Name = "ToolStripMenuItemGetShareScript"
        Me.ToolStripMenuItemGetShareScript.Size = New System.Drawing.Size(242, 22)
        Me.ToolStripMenuItemGetShareScript.Text = "Get Shared Scripts..."
        '
        'AddNewToolStripMenuItem
        '
        Me.AddNewToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CurrentConsoleLineToolStripMenuItem, Me.ToolStripSeparator2, Me.CurrentScriptToolStripMenuItem, Me.ScriptFromFileToolStripMenuItem, Me.ToolStripSeparator5, Me.ContainerToolStripMenuItem})
        Me.AddNewToolStripMenuItem.Image = CType(resources.GetObject("AddNewToolStripMenuItem.Image"), System.Drawing.Image)
        Me.AddNewToolStripMenuItem.Name = "AddNewToolStripMenuItem"
        Me.AddNewToolStripMenuItem.Size = New System.Drawing.Size(242, 22)
        Me.AddNewToolStripMenuItem.Text = "&Add"
        '
        'CurrentConsoleLineToolStripMenuItem
        '
        Me.CurrentConsoleLineToolStripMenuItem.Name = "CurrentConsoleLineToolStripMenuItem"
        Me.CurrentConsoleLineToolStripMenuItem.ShortcutKeys = CType(((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Alt) _
                    Or System.Windows.Forms.Keys.O), System.Windows.Forms.Keys)
        Me.CurrentConsoleLineToolStripMenuItem.Size = New System.Drawing.Size(270, 22)
        Me.CurrentConsoleLineToolStripMenuItem.Text = "One-Liner From Console"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(267, 6)
        '
        'CurrentScriptToolStripMenuItem
        '
        Me.CurrentScriptToolStripMenuItem.Name = "CurrentScriptToolStripMenuItem"
        Me.CurrentScriptToolStripMenuItem.ShortcutKeys = CType(((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Alt) _
                    Or System.Windows.Forms.Keys.S), System.Windows.Forms.Keys)
        Me.CurrentScriptToolStripMenuItem.Size = New System.Drawing.Size(270, 22)
        Me.CurrentScriptToolStripMenuItem.Text = "Script From Editor"
        '
        'ScriptFromFileToolStripMenuItem
        '
        Me.ScriptFromFileToolStripMenuItem.Name = "ScriptFromFileToolStripMenuItem"
        Me.ScriptFromFileToolStripMenuItem.Size = New System.Drawing.Size(270, 22)
        Me.ScriptFromFileToolStripMenuItem.Text = "Script From File..."
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(267, 6)
        '
        'ContainerToolStripMenuItem
        '
        Me.ContainerToolStripMenuItem.Image = CType(resources.GetObject("ContainerToolStripMenuItem.Image"), System.Drawing.Image)
        Me.ContainerToolStripMenuItem.Name = "ContainerToolStripMenuItem"
        Me.ContainerToolStripMenuItem.ShortcutKeys = CType(((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Alt) _
                    Or System.Windows.Forms.Keys.F), System.Windows.Forms.Keys)
        Me.ContainerToolStripMenuItem.Size = New System.Drawing.Size(270, 22)
        Me.ContainerToolStripMenuItem.Text = "Folder"
        '
        'MergeToolStripMenuItem
        '
        Me.MergeToolStripMenuItem.Image = CType(resources.GetObject("MergeToolStripMenuItem.Image"), System.Drawing.Image)
        Me.MergeToolStripMenuItem.Name = "MergeToolStripMenuItem"
        Me.MergeToolStripMenuItem.Size = New System.Drawing.Size(242, 22)
        Me.MergeToolStripMenuItem.Text = "Merge..."
        '
        'EditSeparator
        '
        Me.EditSeparator.Name = "EditSeparator"
        Me.EditSeparator.Size = New System.Drawing.Size(239, 6)
        '
        'SubmitScriptToolStripMenuItem
        '
        Me.SubmitScriptToolStripMenuItem.Image = My.Resources.Resources.document_up
        Me.SubmitScriptToolStripMenuItem.Name = "SubmitScriptToolStripMenuItem"
        Me.SubmitScriptToolStripMenuItem.Size = New System.Drawing.Size(242, 22)
        Me.SubmitScriptToolStripMenuItem.Text = "Submit to Community..."
        '
        'PublishNetworkToolStripMenuItem
        '
        Me.PublishNetworkToolStripMenuItem.Image = My.Resources.Resources.users_into_16
        Me.PublishNetworkToolStripMenuItem.Name = "PublishNetworkToolStripMenuItem"
        Me.PublishNetworkToolStripMenuItem.Size = New System.Drawing.Size(242, 22)
        Me.PublishNetworkToolStripMenuItem.Text = "Publish Shared Script..."
        '
        'ToolStripMenuItemEmail
        '
        Me.ToolStripMenuItemEmail.Image = My.Resources.Resources.mail21
        Me.ToolStripMenuItemEmail.Name = "ToolStripMenuItemEmail"
        Me.ToolStripMenuItemEmail.Size = New System.Drawing.Size(242, 22)
        Me.ToolStripMenuItemEmail.Text = "Email..."
        '
        'ToolStripSeparator8
        '
        Me.ToolStripSeparator8.Name = "ToolStripSeparator8"
        Me.ToolStripSeparator8.Size = New System.Drawing.Size(239, 6)
        '
        'CheckInToolStripMenuItem
        '
        Me.CheckInToolStripMenuItem.Image = CType(resources.GetObject("CheckInToolStripMenuItem.Image"), System.Drawing.Image)
        Me.CheckInToolStripMenuItem.Name = "CheckInToolStripMenuItem"
        Me.CheckInToolStripMenuItem.Size = New System.Drawing.Size(242, 22)
        Me.CheckInToolStripMenuItem.Text = "Embed in Library"
        '
        'EmbedScriptToolStripMenuItem
        '
        Me.EmbedScriptToolStripMenuItem.Image = CType(resources.GetObject("EmbedScriptToolStripMenuItem.Image"), System.Drawing.Image)
        Me.EmbedScriptToolStripMenuItem.Name = "EmbedScriptToolStripMenuItem"
        Me.EmbedScriptToolStripMenuItem.Size = New System.Drawing.Size(242, 22)
        Me.EmbedScriptToolStripMenuItem.Text = "Change to Linked File"
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(239, 6)
        '
        'CopyToolStripMenuItem
        '
        Me.CopyToolStripMenuItem.Image = CType(resources.GetObject("CopyToolStripMenuItem.Image"), System.Drawing.Image)
        Me.CopyToolStripMenuItem.Name = "CopyToolStripMenuItem"
        Me.CopyToolStripMenuItem.Size = New System.Drawing.Size(242, 22)
        Me.CopyToolStripMenuItem.Text = "&Copy Item"
        '
        'PasteToolStripMenuItem
        '
        Me.PasteToolStripMenuItem.Image = CType(resources.GetObject("PasteToolStripMenuItem.Image"), System.Drawing.Image)
        Me.PasteToolStripMenuItem.Name = "PasteToolStripMenuItem"
        Me.PasteToolStripMenuItem.Size = New System.Drawing.Size(242, 22)
        Me.PasteToolStripMenuItem.Text = "&Paste Item"
        '
        'CutToolStripMenuItem
        '
        Me.CutToolStripMenuItem.Image = CType(resources.GetObject("CutToolStripMenuItem.Image"), System.Drawing.Image)
        Me.CutToolStripMenuItem.Name = "CutToolStripMenuItem"
        Me.CutToolStripMenuItem.Size = New System.Drawing.Size(242, 22)
        Me.CutToolStripMenuItem.Text = "C&ut Item"
        '
        'ToolStripSeparator16
        '
        Me.ToolStripSeparator16.Name = "ToolStripSeparator16"
        Me.ToolStripSeparator16.Size = New System.Drawing.Size(239, 6)
        '
        'CopyToConsoleToolStripMenuItem
        '
        Me.CopyToConsoleToolStripMenuItem.Name = "CopyToConsoleToolStripMenuItem"
        Me.CopyToConsoleToolStripMenuItem.Size = New System.Drawing.Size(242, 22)
        Me.CopyToConsoleToolStripMenuItem.Text = "Paste Code Into Console"
        '
        'CopyToEditorToolStripMenuItem
        '
        Me.CopyToEditorToolStripMenuItem.Name = "CopyToEditorToolStripMenuItem"
        Me.CopyToEditorToolStripMenuItem.Size = New System.Drawing.Size(242, 22)
        Me.CopyToEditorToolStripMenuItem.Text = "Paste Code Into Editor"
        '
        'EditInEditorToolStripMenuItem
        '
        Me.EditInEditorToolStripMenuItem.Image = CType(resources.GetObject("EditInEditorToolStripMenuItem.Image"), System.Drawing.Image)
        Me.EditInEditorToolStripMenuItem.Name = "EditInEditorToolStripMenuItem"
        Me.EditInEditorToolStripMenuItem.Size = New System.Drawing.Size(242, 22)
        Me.EditInEditorToolStripMenuItem.Text = "Edit..."
        '
        'UpdateFromConsoleToolStripMenuItem
        '
        Me.UpdateFromConsoleToolStripMenuItem.Image = CType(resources.GetObject("UpdateFromConsoleToolStripMenuItem.Image"), System.Drawing.Image)
        Me.UpdateFromConsoleToolStripMenuItem.Name = "UpdateFromConsoleToolStripMenuItem"
        Me.UpdateFromConsoleToolStripMenuItem.Size = New System.Drawing.Size(242, 22)
        Me.UpdateFromConsoleToolStripMenuItem.Text = "Update From Console"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(239, 6)
        '
        'RenameToolStripMenuItem
        '
        Me.RenameToolStripMenuItem.Image = CType(resources.GetObject("RenameToolStripMenuItem.Image"), System.Drawing.Image)
        Me.RenameToolStripMenuItem.Name = "RenameToolStripMenuItem"
        Me.RenameToolStripMenuItem.ShortcutKeys = System.Windows.Forms.Keys.F2
        Me.RenameToolStripMenuItem.Size = New System.Drawing.Size(242, 22)
        Me.RenameToolStripMenuItem.Text = "&Rename"
        '
        'DeleteToolStripMenuItem
        '
        Me.DeleteToolStripMenuItem.Image = CType(resources.GetObject("DeleteToolStripMenuItem.Image"), System.Drawing.Image)
        Me.DeleteToolStripMenuItem.Name = "DeleteToolStripMenuItem"
        Me.DeleteToolStripMenuItem.ShortcutKeys = System.Windows.Forms.Keys.Delete
        Me.DeleteToolStripMenuItem.Size = New System.Drawing.Size(242, 22)
        Me.DeleteToolStripMenuItem.Text = "Remove"
        '
        'ToolStripSeparator11
        '
        Me.ToolStripSeparator11.Name = "ToolStripSeparator11"
        Me.ToolStripSeparator11.Size = New System.Drawing.Size(239, 6)
        '
        'EditToolStripMenuItem
        '
        Me.EditToolStripMenuItem.Image = CType(resources.GetObject("EditToolStripMenuItem.Image"), System.Drawing.Image)
        Me.EditToolStripMenuItem.Name = "EditToolStripMenuItem"
        Me.EditToolStripMenuItem.Size = New System.Drawing.Size(242, 22)
        Me.EditToolStripMenuItem.Text = "Properties"
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "folder.png")
        Me.ImageList1.Images.SetKeyName(1, "console.png")
        Me.ImageList1.Images.SetKeyName(2, "powershell16Link.png")
        Me.ImageList1.Images.SetKeyName(3, "powershell16.png")
        Me.ImageList1.Images.SetKeyName(4, "powershell16NEW")
        Me.ImageList1.Images.SetKeyName(5, "powershell16NEWLink.png")
        Me.ImageList1.Images.SetKeyName(6, "consoleiconNEW")
        Me.ImageList1.Images.SetKeyName(7, "folderNEW")
        Me.ImageList1.Images.SetKeyName(8, "package.png")
        Me.ImageList1.Images.SetKeyName(9, "vbsScript.png")
        Me.ImageList1.Images.SetKeyName(10, "vbsLinkNew.png")
        Me.ImageList1.Images.SetKeyName(11, "vbsEmbedded.png")
        Me.ImageList1.Images.SetKeyName(12, "vbsEmbeddedNew.png")
        Me.ImageList1.Images.SetKeyName(13, "documentGeneric.png")
        Me.ImageList1.Images.SetKeyName(14, "documentGenericLink.png")
        Me.ImageList1.Images.SetKeyName(15, "documentGenericLinkNew.png")
        Me.ImageList1.Images.SetKeyName(16, "documentGenericNew.png")
        Me.ImageList1.Images.SetKeyName(17, "powershell16Blocked.png")
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Dock = System.Windows.Forms.DockStyle.Top
        Me.ToolStrip1.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ToolStripButton1, Me.ToolStripButton10, Me.ToolStripButton2, Me.ToolStripButton5, Me.ToolStripButtonLocal, Me.ToolStripButtonRemote, Me.ToolStripButton4, Me.ToolStripButton6, Me.ToolStripButton7, Me.ToolStripButton8})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(301, 25)
        Me.ToolStrip1.Stretch = True
        Me.ToolStrip1.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.ToolStrip1.TabIndex = 2
        Me.ToolStrip1.TabStop = False
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'ToolStripButton1
        '
        Me.ToolStripButton1.Image = My.Resources.Resources.document_down
        Me.ToolStripButton1.ImageFixedSize = New System.Drawing.Size(16, 16)
        Me.ToolStripButton1.Name = "ToolStripButton1"
        Me.ToolStripButton1.Tooltip = "Download community scripts"
        '
        'ToolStripButton10
        '
        Me.ToolStripButton10.Image = My.Resources.Resources.server_to_client_16
        Me.ToolStripButton10.ImageFixedSize = New System.Drawing.Size(16, 16)
        Me.ToolStripButton10.Name = "ToolStripButton10"
        Me.ToolStripButton10.Text = "ToolStripButton10"
        Me.ToolStripButton10.Tooltip = "Get shared scripts"
        '
        'ToolStripButton2
        '
        Me.ToolStripButton2.BeginGroup = True
        Me.ToolStripButton2.Enabled = False
        Me.ToolStripButton2.Image = My.Resources.Resources.document_up
        Me.ToolStripButton2.ImageFixedSize = New System.Drawing.Size(16, 16)
        Me.ToolStripButton2.Name = "ToolStripButton2"
        Me.ToolStripButton2.Tooltip = "Submit to community"
        '
        'ToolStripButton5
        '
        Me.ToolStripButton5.Enabled = False
        Me.ToolStripButton5.Image = My.Resources.Resources.users_into_16
        Me.ToolStripButton5.ImageFixedSize = New System.Drawing.Size(16, 16)
        Me.ToolStripButton5.Name = "ToolStripButton5"
        Me.ToolStripButton5.Tooltip = "Publish shared script"
        '
        'ToolStripButtonLocal
        '
        Me.ToolStripButtonLocal.Enabled = False
        Me.ToolStripButtonLocal.Image = My.Resources.Resources.media_play
        Me.ToolStripButtonLocal.ImageFixedSize = New System.Drawing.Size(16, 16)
        Me.ToolStripButtonLocal.Name = "ToolStripButtonLocal"
        Me.ToolStripButtonLocal.Text = "Execute"
        Me.ToolStripButtonLocal.Tooltip = "Execute locally"
        '
        'ToolStripButtonRemote
        '
        Me.ToolStripButtonRemote.Enabled = False
        Me.ToolStripButtonRemote.Image = My.Resources.Resources.media_play_global
        Me.ToolStripButtonRemote.ImageFixedSize = New System.Drawing.Size(16, 16)
        Me.ToolStripButtonRemote.Name = "ToolStripButtonRemote"
        Me.ToolStripButtonRemote.Text = "Execute Remotely"
        Me.ToolStripButtonRemote.Tooltip = "Execute remotely"
        '
        'ToolStripButton4
        '
        Me.ToolStripButton4.BeginGroup = True
        Me.ToolStripButton4.Image = My.Resources.Resources.console1
        Me.ToolStripButton4.ImageFixedSize = New System.Drawing.Size(16, 16)
        Me.ToolStripButton4.Name = "ToolStripButton4"
        Me.ToolStripButton4.Text = "ToolStripButton4"
        Me.ToolStripButton4.Tooltip = "Add current console line to Solution Set"
        '
        'ToolStripButton6
        '
        Me.ToolStripButton6.Image = My.Resources.Resources.powershelllogo32
        Me.ToolStripButton6.ImageFixedSize = New System.Drawing.Size(16, 16)
        Me.ToolStripButton6.Name = "ToolStripButton6"
        Me.ToolStripButton6.Text = "ToolStripButton6"
        Me.ToolStripButton6.Tooltip = "Add current script in editor to your Solution Set"
        '
        'ToolStripButton7
        '
        Me.ToolStripButton7.Image = My.Resources.Resources.folder16
        Me.ToolStripButton7.ImageFixedSize = New System.Drawing.Size(16, 16)
        Me.ToolStripButton7.Name = "ToolStripButton7"
        Me.ToolStripButton7.Text = "ToolStripButton7"
        Me.ToolStripButton7.Tooltip = "Adds a new folder to your Solution Set"
        '
        'ToolStripButton8
        '
        Me.ToolStripButton8.Image = My.Resources.Resources.help2
        Me.ToolStripButton8.ImageFixedSize = New System.Drawing.Size(16, 16)
        Me.ToolStripButton8.ItemAlignment = DevComponents.DotNetBar.eItemAlignment.Far
        Me.ToolStripButton8.Name = "ToolStripButton8"
        '
        'ToolStrip2
        '
        Me.ToolStrip2.Dock = System.Windows.Forms.DockStyle.Top
        Me.ToolStrip2.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ToolStripLabel1, Me.ToolStripTextBox1, Me.ToolStripButton9})
        Me.ToolStrip2.Location = New System.Drawing.Point(0, 25)
        Me.ToolStrip2.Name = "ToolStrip2"
        Me.ToolStrip2.Size = New System.Drawing.Size(301, 25)
        Me.ToolStrip2.Stretch = True
        Me.ToolStrip2.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.ToolStrip2.TabIndex = 3
        Me.ToolStrip2.TabStop = False
        '
        'ToolStripLabel1
        '
        Me.ToolStripLabel1.Name = "ToolStripLabel1"
        Me.ToolStripLabel1.Text = "Find:"
        '
        'ToolStripTextBox1
        '
        Me.ToolStripTextBox1.Name = "ToolStripTextBox1"
        Me.ToolStripTextBox1.Stretch = True
        Me.ToolStripTextBox1.WatermarkColor = System.Drawing.SystemColors.GrayText
        '
        'ToolStripButton9
        '
        Me.ToolStripButton9.Image = My.Resources.Resources.lupe2
        Me.ToolStripButton9.ImageFixedSize = New System.Drawing.Size(16, 16)
        Me.ToolStripButton9.Name = "ToolStripButton9"
        Me.ToolStripButton9.Text = "Search"
        '
        'TreeView1
        '
        Me.TreeView1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreeView1.FullRowSelect = True
        Me.TreeView1.HideSelection = False
        Me.TreeView1.ImageIndex = 0
        Me.TreeView1.ImageList = Me.ImageList1
        Me.TreeView1.LabelEdit = True
        Me.TreeView1.Location = New System.Drawing.Point(0, 50)
        Me.TreeView1.Name = "TreeView1"
        Me.TreeView1.SelectedImageIndex = 0
        Me.TreeView1.Size = New System.Drawing.Size(301, 371)
        Me.TreeView1.TabIndex = 1
        '
        'TreeViewSelector
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.TreeView1)
        Me.Controls.Add(Me.ToolStrip2)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Name = "TreeViewSelector"
        Me.Size = New System.Drawing.Size(301, 421)
        Me.ContextMenuStrip1.ResumeLayout(False)
        CType(Me.ToolStrip1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ToolStrip2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
