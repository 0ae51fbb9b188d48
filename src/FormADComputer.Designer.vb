Imports DevComponents.DotNetBar
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormADComputer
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormADComputer))
        Me.ButtonOK = New System.Windows.Forms.Button()
        Me.ButtonCancel = New System.Windows.Forms.Button()
        Me.TextBoxXFQD = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.TextBoxXPassword = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.TextBoxXUsername = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.TreeViewComputer = New System.Windows.Forms.TreeView()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ButtonSearchAD = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.LabelCount = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.TextBoxXComputer = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.ButtonAdd = New System.Windows.Forms.Button()
        Me.ListViewExComputer = New DevComponents.DotNetBar.Controls.ListViewEx()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.DeleteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TextBoxXOU = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.TextBoxXFilters = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.ButtonStopSearch = New System.Windows.Forms.Button()
        Me.ComboBoxExSearchType = New DevComponents.DotNetBar.Controls.ComboBoxEx()
        Me.ComboItem1 = New DevComponents.Editors.ComboItem()
        Me.ComboItem2 = New DevComponents.Editors.ComboItem()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.ButtonRemove = New System.Windows.Forms.Button()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.LoadingCircleSearch = New MRG.Controls.UI.LoadingCircle()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.LabelX2 = New DevComponents.DotNetBar.LabelX()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'ButtonOK
        '
        Me.ButtonOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.ButtonOK.Location = New System.Drawing.Point(319, 15)
        Me.ButtonOK.Name = "ButtonOK"
        Me.ButtonOK.Size = New System.Drawing.Size(67, 23)
        Me.ButtonOK.TabIndex = 7
        Me.ButtonOK.Text = "Accept"
        Me.ButtonOK.UseVisualStyleBackColor = True
        '
        'ButtonCancel
        '
        Me.ButtonCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonCancel.Location = New System.Drawing.Point(392, 15)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Size = New System.Drawing.Size(67, 23)
        Me.ButtonCancel.TabIndex = 8
        Me.ButtonCancel.Text = "Cancel"
        Me.ButtonCancel.UseVisualStyleBackColor = True
        '
        'TextBoxXFQD
        '
        '
        '
        '
        Me.TextBoxXFQD.Border.Class = "TextBoxBorder"
        Me.TextBoxXFQD.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.TextBoxXFQD.Enabled = False
        Me.TextBoxXFQD.Location = New System.Drawing.Point(77, 40)
        Me.TextBoxXFQD.Name = "TextBoxXFQD"
        Me.TextBoxXFQD.Size = New System.Drawing.Size(129, 20)
        Me.TextBoxXFQD.TabIndex = 1
        Me.TextBoxXFQD.WatermarkText = "<domain.com>"
        '
        'TextBoxXPassword
        '
        '
        '
        '
        Me.TextBoxXPassword.Border.Class = "TextBoxBorder"
        Me.TextBoxXPassword.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.TextBoxXPassword.Enabled = False
        Me.TextBoxXPassword.Location = New System.Drawing.Point(77, 89)
        Me.TextBoxXPassword.Name = "TextBoxXPassword"
        Me.TextBoxXPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.TextBoxXPassword.Size = New System.Drawing.Size(129, 20)
        Me.TextBoxXPassword.TabIndex = 3
        Me.TextBoxXPassword.WatermarkText = "<Blank for current user>"
        '
        'TextBoxXUsername
        '
        '
        '
        '
        Me.TextBoxXUsername.Border.Class = "TextBoxBorder"
        Me.TextBoxXUsername.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.TextBoxXUsername.Enabled = False
        Me.TextBoxXUsername.Location = New System.Drawing.Point(77, 63)
        Me.TextBoxXUsername.Name = "TextBoxXUsername"
        Me.TextBoxXUsername.Size = New System.Drawing.Size(129, 20)
        Me.TextBoxXUsername.TabIndex = 2
        Me.TextBoxXUsername.WatermarkText = "<Blank for current user>"
        '
        'TreeViewComputer
        '
        Me.TreeViewComputer.CheckBoxes = True
        Me.TreeViewComputer.ImageIndex = 0
        Me.TreeViewComputer.ImageList = Me.ImageList1
        Me.TreeViewComputer.Location = New System.Drawing.Point(6, 19)
        Me.TreeViewComputer.Name = "TreeViewComputer"
        Me.TreeViewComputer.SelectedImageIndex = 0
        Me.TreeViewComputer.Size = New System.Drawing.Size(195, 309)
        Me.TreeViewComputer.TabIndex = 7
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "folder.png")
        Me.ImageList1.Images.SetKeyName(1, "workstation1.png")
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Enabled = False
        Me.Label1.Location = New System.Drawing.Point(25, 42)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(46, 13)
        Me.Label1.TabIndex = 11
        Me.Label1.Text = "Domain:"
        '
        'ButtonSearchAD
        '
        Me.ButtonSearchAD.Location = New System.Drawing.Point(6, 293)
        Me.ButtonSearchAD.Name = "ButtonSearchAD"
        Me.ButtonSearchAD.Size = New System.Drawing.Size(77, 23)
        Me.ButtonSearchAD.TabIndex = 6
        Me.ButtonSearchAD.Text = "Search"
        Me.ButtonSearchAD.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Enabled = False
        Me.Label2.Location = New System.Drawing.Point(7, 65)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(61, 13)
        Me.Label2.TabIndex = 18
        Me.Label2.Text = "User name:"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Enabled = False
        Me.Label3.Location = New System.Drawing.Point(15, 91)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(56, 13)
        Me.Label3.TabIndex = 19
        Me.Label3.Text = "Password:"
        '
        'LabelCount
        '
        Me.LabelCount.AutoSize = True
        Me.LabelCount.Location = New System.Drawing.Point(6, 331)
        Me.LabelCount.Name = "LabelCount"
        Me.LabelCount.Size = New System.Drawing.Size(119, 13)
        Me.LabelCount.TabIndex = 20
        Me.LabelCount.Text = "10000 computers found"
        Me.LabelCount.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(6, 10)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(66, 13)
        Me.Label5.TabIndex = 22
        Me.Label5.Text = "Computer(s):"
        '
        'TextBoxXComputer
        '
        '
        '
        '
        Me.TextBoxXComputer.Border.Class = "TextBoxBorder"
        Me.TextBoxXComputer.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.TextBoxXComputer.Location = New System.Drawing.Point(78, 6)
        Me.TextBoxXComputer.Name = "TextBoxXComputer"
        Me.TextBoxXComputer.Size = New System.Drawing.Size(206, 20)
        Me.TextBoxXComputer.TabIndex = 1
        Me.TextBoxXComputer.WatermarkText = "<computerName, IPAddress...>"
        '
        'ButtonAdd
        '
        Me.ButtonAdd.Location = New System.Drawing.Point(290, 6)
        Me.ButtonAdd.Name = "ButtonAdd"
        Me.ButtonAdd.Size = New System.Drawing.Size(69, 23)
        Me.ButtonAdd.TabIndex = 2
        Me.ButtonAdd.Text = "Add"
        Me.ButtonAdd.UseVisualStyleBackColor = True
        '
        'ListViewExComputer
        '
        Me.ListViewExComputer.Activation = System.Windows.Forms.ItemActivation.OneClick
        Me.ListViewExComputer.AllowDrop = True
        '
        '
        '
        Me.ListViewExComputer.Border.Class = "ListViewBorder"
        Me.ListViewExComputer.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ListViewExComputer.ContextMenuStrip = Me.ContextMenuStrip1
        Me.ListViewExComputer.FullRowSelect = True
        Me.ListViewExComputer.Location = New System.Drawing.Point(9, 32)
        Me.ListViewExComputer.Name = "ListViewExComputer"
        Me.ListViewExComputer.Size = New System.Drawing.Size(422, 383)
        Me.ListViewExComputer.SmallImageList = Me.ImageList1
        Me.ListViewExComputer.TabIndex = 25
        Me.ListViewExComputer.UseCompatibleStateImageBehavior = False
        Me.ListViewExComputer.View = System.Windows.Forms.View.Details
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.DeleteToolStripMenuItem})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(108, 26)
        '
        'DeleteToolStripMenuItem
        '
        Me.DeleteToolStripMenuItem.Image = My.Resources.Resources.delete
        Me.DeleteToolStripMenuItem.Name = "DeleteToolStripMenuItem"
        Me.DeleteToolStripMenuItem.Size = New System.Drawing.Size(107, 22)
        Me.DeleteToolStripMenuItem.Text = "Delete"
        '
        'TextBoxXOU
        '
        '
        '
        '
        Me.TextBoxXOU.Border.Class = "TextBoxBorder"
        Me.TextBoxXOU.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.TextBoxXOU.Location = New System.Drawing.Point(7, 142)
        Me.TextBoxXOU.Name = "TextBoxXOU"
        Me.TextBoxXOU.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TextBoxXOU.Size = New System.Drawing.Size(199, 20)
        Me.TextBoxXOU.TabIndex = 4
        Me.TextBoxXOU.WatermarkText = "<OU1\OU2\""OU3"">"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(7, 126)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(76, 13)
        Me.Label6.TabIndex = 26
        Me.Label6.Text = "OU Path Filter:"
        '
        'TextBoxXFilters
        '
        '
        '
        '
        Me.TextBoxXFilters.Border.Class = "TextBoxBorder"
        Me.TextBoxXFilters.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.TextBoxXFilters.Location = New System.Drawing.Point(7, 187)
        Me.TextBoxXFilters.Name = "TextBoxXFilters"
        Me.TextBoxXFilters.Size = New System.Drawing.Size(199, 20)
        Me.TextBoxXFilters.TabIndex = 5
        Me.TextBoxXFilters.WatermarkText = "<Name, Name*, *Name*>"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(7, 171)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(50, 13)
        Me.Label4.TabIndex = 24
        Me.Label4.Text = "CN Filter:"
        '
        'ButtonStopSearch
        '
        Me.ButtonStopSearch.Enabled = False
        Me.ButtonStopSearch.Location = New System.Drawing.Point(89, 293)
        Me.ButtonStopSearch.Name = "ButtonStopSearch"
        Me.ButtonStopSearch.Size = New System.Drawing.Size(77, 23)
        Me.ButtonStopSearch.TabIndex = 8
        Me.ButtonStopSearch.Text = "Cancel"
        Me.ButtonStopSearch.UseVisualStyleBackColor = True
        '
        'ComboBoxExSearchType
        '
        Me.ComboBoxExSearchType.DisplayMember = "Text"
        Me.ComboBoxExSearchType.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.ComboBoxExSearchType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxExSearchType.FormattingEnabled = True
        Me.ComboBoxExSearchType.ItemHeight = 14
        Me.ComboBoxExSearchType.Items.AddRange(New Object() {Me.ComboItem1, Me.ComboItem2})
        Me.ComboBoxExSearchType.Location = New System.Drawing.Point(77, 14)
        Me.ComboBoxExSearchType.Name = "ComboBoxExSearchType"
        Me.ComboBoxExSearchType.Size = New System.Drawing.Size(129, 20)
        Me.ComboBoxExSearchType.TabIndex = 0
        '
        'ComboItem1
        '
        Me.ComboItem1.Text = "Root DSE"
        '
        'ComboItem2
        '
        Me.ComboItem2.Text = "Domain"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(6, 16)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(61, 13)
        Me.Label7.TabIndex = 55
        Me.Label7.Text = "Query type:"
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Location = New System.Drawing.Point(12, 12)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(445, 447)
        Me.TabControl1.TabIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.ButtonRemove)
        Me.TabPage1.Controls.Add(Me.ListViewExComputer)
        Me.TabPage1.Controls.Add(Me.ButtonAdd)
        Me.TabPage1.Controls.Add(Me.Label5)
        Me.TabPage1.Controls.Add(Me.TextBoxXComputer)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(437, 421)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Selected Computers"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'ButtonRemove
        '
        Me.ButtonRemove.Location = New System.Drawing.Point(362, 6)
        Me.ButtonRemove.Name = "ButtonRemove"
        Me.ButtonRemove.Size = New System.Drawing.Size(69, 23)
        Me.ButtonRemove.TabIndex = 26
        Me.ButtonRemove.Text = "Remove"
        Me.ButtonRemove.UseVisualStyleBackColor = True
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.GroupBox2)
        Me.TabPage2.Controls.Add(Me.GroupBox1)
        Me.TabPage2.Controls.Add(Me.LabelX2)
        Me.TabPage2.Controls.Add(Me.ButtonSearchAD)
        Me.TabPage2.Controls.Add(Me.ButtonStopSearch)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(437, 421)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Search Active Directory"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.LoadingCircleSearch)
        Me.GroupBox2.Controls.Add(Me.TreeViewComputer)
        Me.GroupBox2.Controls.Add(Me.LabelCount)
        Me.GroupBox2.Location = New System.Drawing.Point(224, 68)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(207, 347)
        Me.GroupBox2.TabIndex = 32
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Search results"
        '
        'LoadingCircleSearch
        '
        Me.LoadingCircleSearch.Active = False
        Me.LoadingCircleSearch.BackColor = System.Drawing.SystemColors.Window
        Me.LoadingCircleSearch.Color = System.Drawing.Color.FromArgb(CType(CType(161, Byte), Integer), CType(CType(219, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.LoadingCircleSearch.InnerCircleRadius = 5
        Me.LoadingCircleSearch.Location = New System.Drawing.Point(161, 291)
        Me.LoadingCircleSearch.Name = "LoadingCircleSearch"
        Me.LoadingCircleSearch.NumberSpoke = 12
        Me.LoadingCircleSearch.OuterCircleRadius = 11
        Me.LoadingCircleSearch.RotationSpeed = 100
        Me.LoadingCircleSearch.Size = New System.Drawing.Size(35, 33)
        Me.LoadingCircleSearch.SpokeThickness = 2
        Me.LoadingCircleSearch.StylePreset = MRG.Controls.UI.LoadingCircle.StylePresets.MacOSX
        Me.LoadingCircleSearch.TabIndex = 57
        Me.LoadingCircleSearch.TabStop = False
        Me.LoadingCircleSearch.Text = "LoadingCircle1"
        Me.LoadingCircleSearch.Visible = False
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label7)
        Me.GroupBox1.Controls.Add(Me.TextBoxXOU)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.ComboBoxExSearchType)
        Me.GroupBox1.Controls.Add(Me.TextBoxXUsername)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.TextBoxXFQD)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.TextBoxXFilters)
        Me.GroupBox1.Controls.Add(Me.TextBoxXPassword)
        Me.GroupBox1.Location = New System.Drawing.Point(6, 68)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(212, 218)
        Me.GroupBox1.TabIndex = 31
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Search criteria"
        '
        'LabelX2
        '
        '
        '
        '
        Me.LabelX2.BackgroundStyle.Class = My.Resources.Messages.licInfo2
        Me.LabelX2.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LabelX2.ForeColor = System.Drawing.Color.Black
        Me.LabelX2.Location = New System.Drawing.Point(6, 6)
        Me.LabelX2.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.LabelX2.Name = "LabelX2"
        Me.LabelX2.Size = New System.Drawing.Size(425, 59)
        Me.LabelX2.TabIndex = 56
        Me.LabelX2.Text = resources.GetString("LabelX2.Text")
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.ButtonCancel)
        Me.Panel1.Controls.Add(Me.ButtonOK)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 465)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(468, 49)
        Me.Panel1.TabIndex = 9
        '
        'FormADComputer
        '
        Me.AcceptButton = Me.ButtonOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me.ButtonCancel
        Me.ClientSize = New System.Drawing.Size(468, 514)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.TabControl1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormADComputer"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Select Remote Computers"
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ButtonOK As System.Windows.Forms.Button
    Friend WithEvents ButtonCancel As System.Windows.Forms.Button
    Friend WithEvents TextBoxXFQD As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents TextBoxXPassword As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents TextBoxXUsername As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents TreeViewComputer As System.Windows.Forms.TreeView
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ButtonSearchAD As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents LabelCount As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents TextBoxXComputer As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents ButtonAdd As System.Windows.Forms.Button
    Friend WithEvents ListViewExComputer As DevComponents.DotNetBar.Controls.ListViewEx
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents DeleteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ButtonStopSearch As System.Windows.Forms.Button
    Friend WithEvents TextBoxXFilters As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents TextBoxXOU As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents ComboBoxExSearchType As DevComponents.DotNetBar.Controls.ComboBoxEx
    Friend WithEvents ComboItem1 As DevComponents.Editors.ComboItem
    Friend WithEvents ComboItem2 As DevComponents.Editors.ComboItem
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents LabelX2 As DevComponents.DotNetBar.LabelX
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents ButtonRemove As System.Windows.Forms.Button
    Friend WithEvents LoadingCircleSearch As MRG.Controls.UI.LoadingCircle
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
End Class
