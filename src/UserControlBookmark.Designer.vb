<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UserControlBookmark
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
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(UserControlBookmark))
        Me.Toolbar1 = New DevComponents.DotNetBar.Bar
        Me.ButtonItemToogle = New DevComponents.DotNetBar.ButtonItem
        Me.ButtonItemEnable = New DevComponents.DotNetBar.ButtonItem
        Me.ButtonItemDelete = New DevComponents.DotNetBar.ButtonItem
        Me.CheckBoxItemCurrentEditor = New DevComponents.DotNetBar.CheckBoxItem
        Me.DataGridViewXBookmark = New DevComponents.DotNetBar.Controls.DataGridViewX
        Me.EnabledState = New System.Windows.Forms.DataGridViewImageColumn
        Me.BookmarkName = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Script = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Line = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.DeleteSelectedBookmarksToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.EnableToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        CType(Me.Toolbar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataGridViewXBookmark, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Toolbar1
        '
        Me.Toolbar1.AntiAlias = True
        Me.Toolbar1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Toolbar1.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.Toolbar1.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ButtonItemToogle, Me.ButtonItemEnable, Me.ButtonItemDelete, Me.CheckBoxItemCurrentEditor})
        Me.Toolbar1.Location = New System.Drawing.Point(0, 0)
        Me.Toolbar1.Name = "Toolbar1"
        Me.Toolbar1.RoundCorners = False
        Me.Toolbar1.Size = New System.Drawing.Size(600, 25)
        Me.Toolbar1.Stretch = True
        Me.Toolbar1.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.Toolbar1.TabIndex = 1
        Me.Toolbar1.TabStop = False
        Me.Toolbar1.Text = "Bar1"
        '
        'ButtonItemToogle
        '
        Me.ButtonItemToogle.Image = My.Resources.Resources.bookmark_toogle
        Me.ButtonItemToogle.Name = "ButtonItemToogle"
        Me.ButtonItemToogle.Text = "Add"
        Me.ButtonItemToogle.Tooltip = "Toogle bookmark on current line"
        Me.ButtonItemToogle.Visible = False
        '
        'ButtonItemEnable
        '
        Me.ButtonItemEnable.Enabled = False
        Me.ButtonItemEnable.Image = My.Resources.Resources.bookmark_enable
        Me.ButtonItemEnable.Name = "ButtonItemEnable"
        Me.ButtonItemEnable.Text = "ButtonItem1"
        Me.ButtonItemEnable.Tooltip = "Enable/disable selected bookmarks"
        '
        'ButtonItemDelete
        '
        Me.ButtonItemDelete.Enabled = False
        Me.ButtonItemDelete.Image = My.Resources.Resources.bookmark_clear
        Me.ButtonItemDelete.Name = "ButtonItemDelete"
        Me.ButtonItemDelete.Text = "ButtonItem1"
        Me.ButtonItemDelete.Tooltip = "Clear selected bookmarks"
        '
        'CheckBoxItemCurrentEditor
        '
        Me.CheckBoxItemCurrentEditor.ItemAlignment = DevComponents.DotNetBar.eItemAlignment.Far
        Me.CheckBoxItemCurrentEditor.Name = "CheckBoxItemCurrentEditor"
        Me.CheckBoxItemCurrentEditor.Text = "Current Editor"
        '
        'DataGridViewXBookmark
        '
        Me.DataGridViewXBookmark.AllowUserToAddRows = False
        Me.DataGridViewXBookmark.AllowUserToDeleteRows = False
        Me.DataGridViewXBookmark.AllowUserToResizeRows = False
        Me.DataGridViewXBookmark.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridViewXBookmark.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.EnabledState, Me.BookmarkName, Me.Script, Me.Line})
        Me.DataGridViewXBookmark.ContextMenuStrip = Me.ContextMenuStrip1
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(15, Byte), Integer), CType(CType(57, Byte), Integer), CType(CType(129, Byte), Integer))
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.Color.FromArgb(CType(CType(15, Byte), Integer), CType(CType(57, Byte), Integer), CType(CType(129, Byte), Integer))
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DataGridViewXBookmark.DefaultCellStyle = DataGridViewCellStyle1
        Me.DataGridViewXBookmark.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DataGridViewXBookmark.GridColor = System.Drawing.Color.FromArgb(CType(CType(208, Byte), Integer), CType(CType(215, Byte), Integer), CType(CType(229, Byte), Integer))
        Me.DataGridViewXBookmark.Location = New System.Drawing.Point(0, 25)
        Me.DataGridViewXBookmark.Name = "DataGridViewXBookmark"
        Me.DataGridViewXBookmark.RowHeadersVisible = False
        Me.DataGridViewXBookmark.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.DataGridViewXBookmark.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DataGridViewXBookmark.Size = New System.Drawing.Size(600, 134)
        Me.DataGridViewXBookmark.TabIndex = 39
        '
        'EnabledState
        '
        Me.EnabledState.HeaderText = My.Resources.Messages.licInfo2
        Me.EnabledState.Image = My.Resources.Resources.breakpoint
        Me.EnabledState.Name = "EnabledState"
        Me.EnabledState.ReadOnly = True
        Me.EnabledState.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.EnabledState.Width = 20
        '
        'BookmarkName
        '
        Me.BookmarkName.HeaderText = "BookmarkName"
        Me.BookmarkName.Name = "BookmarkName"
        Me.BookmarkName.Visible = False
        '
        'Script
        '
        Me.Script.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.Script.FillWeight = 150.0!
        Me.Script.HeaderText = "Script"
        Me.Script.Name = "Script"
        Me.Script.ReadOnly = True
        Me.Script.ToolTipText = "Script name"
        '
        'Line
        '
        Me.Line.HeaderText = "Line"
        Me.Line.Name = "Line"
        Me.Line.ReadOnly = True
        Me.Line.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.Line.ToolTipText = "Breakpoint line number"
        Me.Line.Width = 75
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.DeleteSelectedBookmarksToolStripMenuItem, Me.ToolStripSeparator1, Me.EnableToolStripMenuItem})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(298, 76)
        '
        'DeleteSelectedBookmarksToolStripMenuItem
        '
        Me.DeleteSelectedBookmarksToolStripMenuItem.Enabled = False
        Me.DeleteSelectedBookmarksToolStripMenuItem.Image = My.Resources.Resources.bookmark_clear
        Me.DeleteSelectedBookmarksToolStripMenuItem.Name = "DeleteSelectedBookmarksToolStripMenuItem"
        Me.DeleteSelectedBookmarksToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Alt Or System.Windows.Forms.Keys.C), System.Windows.Forms.Keys)
        Me.DeleteSelectedBookmarksToolStripMenuItem.Size = New System.Drawing.Size(297, 22)
        Me.DeleteSelectedBookmarksToolStripMenuItem.Text = "Clear Selected Bookmarks"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(294, 6)
        '
        'EnableToolStripMenuItem
        '
        Me.EnableToolStripMenuItem.Enabled = False
        Me.EnableToolStripMenuItem.Image = My.Resources.Resources.bookmark_enable
        Me.EnableToolStripMenuItem.Name = "EnableToolStripMenuItem"
        Me.EnableToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Alt Or System.Windows.Forms.Keys.E), System.Windows.Forms.Keys)
        Me.EnableToolStripMenuItem.Size = New System.Drawing.Size(297, 22)
        Me.EnableToolStripMenuItem.Text = "Enable/Disable Selected Bookmarks"
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "bullet_square_blue.png")
        Me.ImageList1.Images.SetKeyName(1, "bullet_square_grey.png")
        '
        'UserControlBookmark
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.DataGridViewXBookmark)
        Me.Controls.Add(Me.Toolbar1)
        Me.Name = "UserControlBookmark"
        Me.Size = New System.Drawing.Size(600, 159)
        CType(Me.Toolbar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataGridViewXBookmark, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Toolbar1 As DevComponents.DotNetBar.Bar
    Friend WithEvents DataGridViewXBookmark As DevComponents.DotNetBar.Controls.DataGridViewX
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents EnableToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ButtonItemToogle As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ButtonItemEnable As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ButtonItemDelete As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents DeleteSelectedBookmarksToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents EnabledState As System.Windows.Forms.DataGridViewImageColumn
    Friend WithEvents BookmarkName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Script As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Line As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents CheckBoxItemCurrentEditor As DevComponents.DotNetBar.CheckBoxItem

End Class
