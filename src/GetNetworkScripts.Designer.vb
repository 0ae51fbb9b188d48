<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class GetNetworkScripts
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(GetNetworkScripts))
        Me.chkCloseOnDownload = New System.Windows.Forms.CheckBox()
        Me.btnDownload = New DevComponents.DotNetBar.ButtonX()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.ToolStripStatusLabelCount = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabelSelected = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabelStatus = New System.Windows.Forms.ToolStripStatusLabel()
        Me.btnSearch = New DevComponents.DotNetBar.ButtonX()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TextBoxXKeyword = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.TreeViewScript = New System.Windows.Forms.TreeView()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.TextBoxXFilename = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.TextBoxXOwner = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.TextBoxXNetworkShareDir = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.ButtonXBrowseDir = New DevComponents.DotNetBar.ButtonX()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.TimerTooltip = New System.Windows.Forms.Timer(Me.components)
        Me.StatusStrip1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'chkCloseOnDownload
        '
        Me.chkCloseOnDownload.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkCloseOnDownload.AutoSize = True
        Me.chkCloseOnDownload.Checked = True
        Me.chkCloseOnDownload.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkCloseOnDownload.Location = New System.Drawing.Point(633, 113)
        Me.chkCloseOnDownload.Name = "chkCloseOnDownload"
        Me.chkCloseOnDownload.Size = New System.Drawing.Size(87, 17)
        Me.chkCloseOnDownload.TabIndex = 37
        Me.chkCloseOnDownload.Text = "Close on Get"
        Me.chkCloseOnDownload.UseVisualStyleBackColor = True
        '
        'btnDownload
        '
        Me.btnDownload.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.btnDownload.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnDownload.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueWithBackground
        Me.btnDownload.Enabled = False
        Me.btnDownload.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnDownload.Image = Global.PSP.My.Resources.Resources.server_to_client_32
        Me.btnDownload.Location = New System.Drawing.Point(611, 58)
        Me.btnDownload.Name = "btnDownload"
        Me.btnDownload.Size = New System.Drawing.Size(109, 42)
        Me.btnDownload.TabIndex = 36
        Me.btnDownload.Text = "Get"
        Me.btnDownload.TextAlignment = DevComponents.DotNetBar.eButtonTextAlignment.Left
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripStatusLabelCount, Me.ToolStripStatusLabelSelected, Me.ToolStripStatusLabelStatus})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 448)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(737, 24)
        Me.StatusStrip1.TabIndex = 35
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'ToolStripStatusLabelCount
        '
        Me.ToolStripStatusLabelCount.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.Right
        Me.ToolStripStatusLabelCount.BorderStyle = System.Windows.Forms.Border3DStyle.SunkenOuter
        Me.ToolStripStatusLabelCount.Name = "ToolStripStatusLabelCount"
        Me.ToolStripStatusLabelCount.Size = New System.Drawing.Size(57, 19)
        Me.ToolStripStatusLabelCount.Text = "Found: 0"
        '
        'ToolStripStatusLabelSelected
        '
        Me.ToolStripStatusLabelSelected.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.Right
        Me.ToolStripStatusLabelSelected.BorderStyle = System.Windows.Forms.Border3DStyle.SunkenOuter
        Me.ToolStripStatusLabelSelected.Name = "ToolStripStatusLabelSelected"
        Me.ToolStripStatusLabelSelected.Size = New System.Drawing.Size(67, 19)
        Me.ToolStripStatusLabelSelected.Text = "Selected: 0"
        '
        'ToolStripStatusLabelStatus
        '
        Me.ToolStripStatusLabelStatus.Name = "ToolStripStatusLabelStatus"
        Me.ToolStripStatusLabelStatus.Size = New System.Drawing.Size(598, 19)
        Me.ToolStripStatusLabelStatus.Spring = True
        '
        'btnSearch
        '
        Me.btnSearch.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.btnSearch.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSearch.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueWithBackground
        Me.btnSearch.Enabled = False
        Me.btnSearch.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSearch.Image = Global.PSP.My.Resources.Resources.document_view
        Me.btnSearch.Location = New System.Drawing.Point(611, 5)
        Me.btnSearch.Name = "btnSearch"
        Me.btnSearch.Size = New System.Drawing.Size(109, 47)
        Me.btnSearch.TabIndex = 34
        Me.btnSearch.Text = "Search"
        Me.btnSearch.TextAlignment = DevComponents.DotNetBar.eButtonTextAlignment.Left
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(6, 49)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(56, 13)
        Me.Label2.TabIndex = 33
        Me.Label2.Text = "Keywords:"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(12, 117)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(162, 13)
        Me.Label1.TabIndex = 32
        Me.Label1.Text = "Select one or more scripts to get:"
        '
        'TextBoxXKeyword
        '
        Me.TextBoxXKeyword.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        '
        '
        '
        Me.TextBoxXKeyword.Border.Class = "TextBoxBorder"
        Me.TextBoxXKeyword.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.TextBoxXKeyword.ButtonCustom.Image = Global.PSP.My.Resources.Resources.delete
        Me.TextBoxXKeyword.ButtonCustom.Visible = True
        Me.TextBoxXKeyword.Location = New System.Drawing.Point(67, 44)
        Me.TextBoxXKeyword.MaxLength = 64
        Me.TextBoxXKeyword.Name = "TextBoxXKeyword"
        Me.TextBoxXKeyword.Size = New System.Drawing.Size(490, 22)
        Me.TextBoxXKeyword.TabIndex = 41
        Me.TextBoxXKeyword.WatermarkBehavior = DevComponents.DotNetBar.eWatermarkBehavior.HideNonFocus
        Me.TextBoxXKeyword.WatermarkText = "Separate keywords with commas (e.g. User,Group)"
        '
        'TreeViewScript
        '
        Me.TreeViewScript.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TreeViewScript.CheckBoxes = True
        Me.TreeViewScript.ImageIndex = 0
        Me.TreeViewScript.ImageList = Me.ImageList1
        Me.TreeViewScript.Location = New System.Drawing.Point(15, 136)
        Me.TreeViewScript.Name = "TreeViewScript"
        Me.TreeViewScript.SelectedImageIndex = 0
        Me.TreeViewScript.Size = New System.Drawing.Size(705, 294)
        Me.TreeViewScript.TabIndex = 38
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
        '
        'TextBoxXFilename
        '
        '
        '
        '
        Me.TextBoxXFilename.Border.Class = "TextBoxBorder"
        Me.TextBoxXFilename.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.TextBoxXFilename.ButtonCustom.Image = Global.PSP.My.Resources.Resources.delete
        Me.TextBoxXFilename.ButtonCustom.Visible = True
        Me.TextBoxXFilename.Location = New System.Drawing.Point(67, 16)
        Me.TextBoxXFilename.MaxLength = 64
        Me.TextBoxXFilename.Name = "TextBoxXFilename"
        Me.TextBoxXFilename.Size = New System.Drawing.Size(200, 22)
        Me.TextBoxXFilename.TabIndex = 39
        Me.TextBoxXFilename.WatermarkBehavior = DevComponents.DotNetBar.eWatermarkBehavior.HideNonFocus
        Me.TextBoxXFilename.WatermarkText = "<filename, filename*, *filename*>"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(6, 21)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(55, 13)
        Me.Label3.TabIndex = 40
        Me.Label3.Text = "File name:"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(271, 21)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(83, 13)
        Me.Label4.TabIndex = 41
        Me.Label4.Text = "Owner account:"
        '
        'TextBoxXOwner
        '
        '
        '
        '
        Me.TextBoxXOwner.Border.Class = "TextBoxBorder"
        Me.TextBoxXOwner.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.TextBoxXOwner.ButtonCustom.Image = Global.PSP.My.Resources.Resources.delete
        Me.TextBoxXOwner.ButtonCustom.Visible = True
        Me.TextBoxXOwner.Location = New System.Drawing.Point(357, 16)
        Me.TextBoxXOwner.MaxLength = 64
        Me.TextBoxXOwner.Name = "TextBoxXOwner"
        Me.TextBoxXOwner.Size = New System.Drawing.Size(200, 22)
        Me.TextBoxXOwner.TabIndex = 40
        Me.TextBoxXOwner.WatermarkBehavior = DevComponents.DotNetBar.eWatermarkBehavior.HideNonFocus
        Me.TextBoxXOwner.WatermarkText = "<owner, owner*, *owner*>"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(20, 7)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(56, 13)
        Me.Label5.TabIndex = 43
        Me.Label5.Text = "Start path:"
        '
        'TextBoxXNetworkShareDir
        '
        Me.TextBoxXNetworkShareDir.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        '
        '
        '
        Me.TextBoxXNetworkShareDir.Border.Class = "TextBoxBorder"
        Me.TextBoxXNetworkShareDir.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.TextBoxXNetworkShareDir.Location = New System.Drawing.Point(82, 5)
        Me.TextBoxXNetworkShareDir.Name = "TextBoxXNetworkShareDir"
        Me.TextBoxXNetworkShareDir.Size = New System.Drawing.Size(439, 20)
        Me.TextBoxXNetworkShareDir.TabIndex = 44
        Me.TextBoxXNetworkShareDir.WatermarkText = "<Enter a start path where your scripts are located>"
        '
        'ButtonXBrowseDir
        '
        Me.ButtonXBrowseDir.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonXBrowseDir.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonXBrowseDir.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueWithBackground
        Me.ButtonXBrowseDir.Location = New System.Drawing.Point(527, 7)
        Me.ButtonXBrowseDir.Name = "ButtonXBrowseDir"
        Me.ButtonXBrowseDir.Size = New System.Drawing.Size(68, 18)
        Me.ButtonXBrowseDir.TabIndex = 45
        Me.ButtonXBrowseDir.Text = "Browse..."
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.TextBoxXFilename)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.TextBoxXOwner)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.TextBoxXKeyword)
        Me.GroupBox1.Location = New System.Drawing.Point(15, 35)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(580, 76)
        Me.GroupBox1.TabIndex = 46
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Search criteria"
        '
        'FolderBrowserDialog1
        '
        Me.FolderBrowserDialog1.Description = "Select a default network share to use for shared scripts:"
        Me.FolderBrowserDialog1.ShowNewFolderButton = False
        '
        'GetNetworkScripts
        '
        Me.AcceptButton = Me.btnSearch
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(737, 472)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.ButtonXBrowseDir)
        Me.Controls.Add(Me.TextBoxXNetworkShareDir)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.TreeViewScript)
        Me.Controls.Add(Me.chkCloseOnDownload)
        Me.Controls.Add(Me.btnDownload)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.btnSearch)
        Me.Controls.Add(Me.Label1)
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(745, 499)
        Me.Name = "GetNetworkScripts"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Get Shared Scripts"
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents chkCloseOnDownload As System.Windows.Forms.CheckBox
    Friend WithEvents btnDownload As DevComponents.DotNetBar.ButtonX
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents ToolStripStatusLabelCount As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents btnSearch As DevComponents.DotNetBar.ButtonX
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TextBoxXKeyword As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents TreeViewScript As System.Windows.Forms.TreeView
    Friend WithEvents TextBoxXFilename As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents TextBoxXOwner As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents TextBoxXNetworkShareDir As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents ButtonXBrowseDir As DevComponents.DotNetBar.ButtonX
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents ToolStripStatusLabelStatus As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents TimerTooltip As System.Windows.Forms.Timer
    Friend WithEvents ToolStripStatusLabelSelected As System.Windows.Forms.ToolStripStatusLabel
End Class
