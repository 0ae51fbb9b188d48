<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UserControlBreakpoint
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
        Me.components = New System.ComponentModel.Container()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(UserControlBreakpoint))
        Me.Toolbar1 = New DevComponents.DotNetBar.Bar()
        Me.ButtonItemAdd = New DevComponents.DotNetBar.ButtonItem()
        Me.ButtonItemRemoveSelected = New DevComponents.DotNetBar.ButtonItem()
        Me.ButtonItemEnableSelected = New DevComponents.DotNetBar.ButtonItem()
        Me.ButtonItemDisableSelected = New DevComponents.DotNetBar.ButtonItem()
        Me.ButtonItemColumns = New DevComponents.DotNetBar.ButtonItem()
        Me.ButtonItemId = New DevComponents.DotNetBar.ButtonItem()
        Me.ButtonItemScript = New DevComponents.DotNetBar.ButtonItem()
        Me.ButtonItemCommand = New DevComponents.DotNetBar.ButtonItem()
        Me.ButtonItemVariable = New DevComponents.DotNetBar.ButtonItem()
        Me.ButtonItemLine = New DevComponents.DotNetBar.ButtonItem()
        Me.ButtonItemColumn = New DevComponents.DotNetBar.ButtonItem()
        Me.ButtonItemAction = New DevComponents.DotNetBar.ButtonItem()
        Me.ButtonItemAccessMode = New DevComponents.DotNetBar.ButtonItem()
        Me.CheckBoxItemCurrentEditor = New DevComponents.DotNetBar.CheckBoxItem()
        Me.DataGridViewXBreakpoint = New DevComponents.DotNetBar.Controls.DataGridViewX()
        Me.EnabledState = New System.Windows.Forms.DataGridViewImageColumn()
        Me.Id = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Script = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Command = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Variable = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Line = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Action = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.HitCount = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Accessmode = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.AddToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RemoveToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.EnableToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DisableToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        CType(Me.Toolbar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataGridViewXBreakpoint, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Toolbar1
        '
        Me.Toolbar1.AntiAlias = True
        Me.Toolbar1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Toolbar1.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.Toolbar1.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ButtonItemAdd, Me.ButtonItemRemoveSelected, Me.ButtonItemEnableSelected, Me.ButtonItemDisableSelected, Me.ButtonItemColumns, Me.CheckBoxItemCurrentEditor})
        Me.Toolbar1.Location = New System.Drawing.Point(0, 0)
        Me.Toolbar1.Name = "Toolbar1"
        Me.Toolbar1.RoundCorners = False
        Me.Toolbar1.Size = New System.Drawing.Size(600, 25)
        Me.Toolbar1.Stretch = True
        Me.Toolbar1.Style = CType(8, DevComponents.DotNetBar.eDotNetBarStyle)
        Me.Toolbar1.TabIndex = 1
        Me.Toolbar1.TabStop = False
        Me.Toolbar1.Text = "Bar1"
        '
        'ButtonItemAdd
        '
        Me.ButtonItemAdd.Image = My.Resources.Resources.breakpoint_add
        Me.ButtonItemAdd.Name = "ButtonItemAdd"
        Me.ButtonItemAdd.Text = "Add"
        Me.ButtonItemAdd.Visible = False
        '
        'ButtonItemRemoveSelected
        '
        Me.ButtonItemRemoveSelected.Enabled = False
        Me.ButtonItemRemoveSelected.Image = My.Resources.Resources.breakpoint_selection_delete
        Me.ButtonItemRemoveSelected.Name = "ButtonItemRemoveSelected"
        Me.ButtonItemRemoveSelected.Text = "Remove All"
        Me.ButtonItemRemoveSelected.Tooltip = "Remove selected breakpoints"
        '
        'ButtonItemEnableSelected
        '
        Me.ButtonItemEnableSelected.BeginGroup = True
        Me.ButtonItemEnableSelected.Enabled = False
        Me.ButtonItemEnableSelected.Image = My.Resources.Resources.breakpoint_selection_enable
        Me.ButtonItemEnableSelected.Name = "ButtonItemEnableSelected"
        Me.ButtonItemEnableSelected.Text = "ButtonItem1"
        Me.ButtonItemEnableSelected.Tooltip = "Enable selected breakpoints"
        Me.ButtonItemEnableSelected.Visible = False
        '
        'ButtonItemDisableSelected
        '
        Me.ButtonItemDisableSelected.Enabled = False
        Me.ButtonItemDisableSelected.Image = My.Resources.Resources.breakpoint_selection_disabled
        Me.ButtonItemDisableSelected.Name = "ButtonItemDisableSelected"
        Me.ButtonItemDisableSelected.Text = "ButtonItem2"
        Me.ButtonItemDisableSelected.Tooltip = "Disable selected breakpoints"
        Me.ButtonItemDisableSelected.Visible = False
        '
        'ButtonItemColumns
        '
        Me.ButtonItemColumns.BeginGroup = True
        Me.ButtonItemColumns.Name = "ButtonItemColumns"
        Me.ButtonItemColumns.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ButtonItemId, Me.ButtonItemScript, Me.ButtonItemCommand, Me.ButtonItemVariable, Me.ButtonItemLine, Me.ButtonItemColumn, Me.ButtonItemAction, Me.ButtonItemAccessMode})
        Me.ButtonItemColumns.Text = "Columns"
        Me.ButtonItemColumns.Tooltip = "Select columns to show/hide"
        Me.ButtonItemColumns.Visible = False
        '
        'ButtonItemId
        '
        Me.ButtonItemId.AutoCheckOnClick = True
        Me.ButtonItemId.Checked = True
        Me.ButtonItemId.Enabled = False
        Me.ButtonItemId.Name = "ButtonItemId"
        Me.ButtonItemId.Text = "Id"
        '
        'ButtonItemScript
        '
        Me.ButtonItemScript.AutoCheckOnClick = True
        Me.ButtonItemScript.Checked = True
        Me.ButtonItemScript.Name = "ButtonItemScript"
        Me.ButtonItemScript.Text = "Script"
        '
        'ButtonItemCommand
        '
        Me.ButtonItemCommand.AutoCheckOnClick = True
        Me.ButtonItemCommand.Checked = True
        Me.ButtonItemCommand.Name = "ButtonItemCommand"
        Me.ButtonItemCommand.Text = "Command"
        '
        'ButtonItemVariable
        '
        Me.ButtonItemVariable.AutoCheckOnClick = True
        Me.ButtonItemVariable.Checked = True
        Me.ButtonItemVariable.Name = "ButtonItemVariable"
        Me.ButtonItemVariable.Text = "Variable"
        '
        'ButtonItemLine
        '
        Me.ButtonItemLine.AutoCheckOnClick = True
        Me.ButtonItemLine.Checked = True
        Me.ButtonItemLine.Name = "ButtonItemLine"
        Me.ButtonItemLine.Text = "Line"
        '
        'ButtonItemColumn
        '
        Me.ButtonItemColumn.AutoCheckOnClick = True
        Me.ButtonItemColumn.Checked = True
        Me.ButtonItemColumn.Name = "ButtonItemColumn"
        Me.ButtonItemColumn.Text = "Column"
        '
        'ButtonItemAction
        '
        Me.ButtonItemAction.AutoCheckOnClick = True
        Me.ButtonItemAction.Checked = True
        Me.ButtonItemAction.Name = "ButtonItemAction"
        Me.ButtonItemAction.Text = "Action"
        '
        'ButtonItemAccessMode
        '
        Me.ButtonItemAccessMode.AutoCheckOnClick = True
        Me.ButtonItemAccessMode.Checked = True
        Me.ButtonItemAccessMode.Name = "ButtonItemAccessMode"
        Me.ButtonItemAccessMode.Text = "AccessMode"
        '
        'CheckBoxItemCurrentEditor
        '
        Me.CheckBoxItemCurrentEditor.ItemAlignment = DevComponents.DotNetBar.eItemAlignment.Far
        Me.CheckBoxItemCurrentEditor.Name = "CheckBoxItemCurrentEditor"
        Me.CheckBoxItemCurrentEditor.Text = "Current Editor"
        '
        'DataGridViewXBreakpoint
        '
        Me.DataGridViewXBreakpoint.AllowUserToAddRows = False
        Me.DataGridViewXBreakpoint.AllowUserToDeleteRows = False
        Me.DataGridViewXBreakpoint.AllowUserToResizeRows = False
        Me.DataGridViewXBreakpoint.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridViewXBreakpoint.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.EnabledState, Me.Id, Me.Script, Me.Command, Me.Variable, Me.Line, Me.Column, Me.Action, Me.HitCount, Me.Accessmode})
        Me.DataGridViewXBreakpoint.ContextMenuStrip = Me.ContextMenuStrip1
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(15, Byte), Integer), CType(CType(57, Byte), Integer), CType(CType(129, Byte), Integer))
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.Color.FromArgb(CType(CType(15, Byte), Integer), CType(CType(57, Byte), Integer), CType(CType(129, Byte), Integer))
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DataGridViewXBreakpoint.DefaultCellStyle = DataGridViewCellStyle1
        Me.DataGridViewXBreakpoint.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DataGridViewXBreakpoint.GridColor = System.Drawing.Color.FromArgb(CType(CType(208, Byte), Integer), CType(CType(215, Byte), Integer), CType(CType(229, Byte), Integer))
        Me.DataGridViewXBreakpoint.Location = New System.Drawing.Point(0, 25)
        Me.DataGridViewXBreakpoint.Name = "DataGridViewXBreakpoint"
        Me.DataGridViewXBreakpoint.RowHeadersVisible = False
        Me.DataGridViewXBreakpoint.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.DataGridViewXBreakpoint.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DataGridViewXBreakpoint.Size = New System.Drawing.Size(600, 134)
        Me.DataGridViewXBreakpoint.TabIndex = 39
        '
        'EnabledState
        '
        Me.EnabledState.HeaderText = My.Resources.Messages.txtTrial3
        Me.EnabledState.Image = My.Resources.Resources.breakpoint
        Me.EnabledState.Name = "EnabledState"
        Me.EnabledState.ReadOnly = True
        Me.EnabledState.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.EnabledState.Width = 20
        '
        'Id
        '
        Me.Id.HeaderText = "Id"
        Me.Id.Name = "Id"
        Me.Id.ReadOnly = True
        Me.Id.ToolTipText = "Breakpoint unique identifier"
        Me.Id.Visible = True
        Me.Id.Width = 35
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
        'Command
        '
        Me.Command.HeaderText = "Command"
        Me.Command.Name = "Command"
        Me.Command.ReadOnly = True
        Me.Command.ToolTipText = "Breakpoint command"
        Me.Command.Visible = False
        '
        'Variable
        '
        Me.Variable.HeaderText = "Variable"
        Me.Variable.Name = "Variable"
        Me.Variable.ReadOnly = True
        Me.Variable.Visible = False
        Me.Variable.Width = 80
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
        'Column
        '
        Me.Column.HeaderText = "Column"
        Me.Column.Name = "Column"
        Me.Column.ReadOnly = True
        Me.Column.ToolTipText = "Breakpoint column number"
        Me.Column.Visible = False
        Me.Column.Width = 50
        '
        'Action
        '
        Me.Action.HeaderText = "Action"
        Me.Action.Name = "Action"
        Me.Action.ReadOnly = True
        Me.Action.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.Action.ToolTipText = "Action to perform on breakpoint"
        Me.Action.Visible = False
        '
        'HitCount
        '
        Me.HitCount.HeaderText = "HitCount"
        Me.HitCount.Name = "HitCount"
        Me.HitCount.ReadOnly = True
        Me.HitCount.ToolTipText = "Breakpoint hitcount"
        Me.HitCount.Visible = False
        Me.HitCount.Width = 25
        '
        'Accessmode
        '
        Me.Accessmode.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.Accessmode.HeaderText = "AccessMode"
        Me.Accessmode.Name = "Accessmode"
        Me.Accessmode.ReadOnly = True
        Me.Accessmode.Visible = False
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AddToolStripMenuItem, Me.RemoveToolStripMenuItem, Me.ToolStripSeparator1, Me.EnableToolStripMenuItem, Me.DisableToolStripMenuItem})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(202, 120)
        '
        'AddToolStripMenuItem
        '
        Me.AddToolStripMenuItem.Name = "AddToolStripMenuItem"
        Me.AddToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Alt Or System.Windows.Forms.Keys.A), System.Windows.Forms.Keys)
        Me.AddToolStripMenuItem.Size = New System.Drawing.Size(201, 22)
        Me.AddToolStripMenuItem.Text = "Add"
        Me.AddToolStripMenuItem.Visible = False
        '
        'RemoveToolStripMenuItem
        '
        Me.RemoveToolStripMenuItem.Enabled = False
        Me.RemoveToolStripMenuItem.Name = "RemoveToolStripMenuItem"
        Me.RemoveToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Alt Or System.Windows.Forms.Keys.R), System.Windows.Forms.Keys)
        Me.RemoveToolStripMenuItem.Size = New System.Drawing.Size(201, 22)
        Me.RemoveToolStripMenuItem.Text = "Remove Selected"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(198, 6)
        Me.ToolStripSeparator1.Visible = False
        '
        'EnableToolStripMenuItem
        '
        Me.EnableToolStripMenuItem.Enabled = False
        Me.EnableToolStripMenuItem.Name = "EnableToolStripMenuItem"
        Me.EnableToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Alt Or System.Windows.Forms.Keys.E), System.Windows.Forms.Keys)
        Me.EnableToolStripMenuItem.Size = New System.Drawing.Size(201, 22)
        Me.EnableToolStripMenuItem.Text = "Enable"
        Me.EnableToolStripMenuItem.Visible = False
        '
        'DisableToolStripMenuItem
        '
        Me.DisableToolStripMenuItem.Enabled = False
        Me.DisableToolStripMenuItem.Name = "DisableToolStripMenuItem"
        Me.DisableToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Alt Or System.Windows.Forms.Keys.D), System.Windows.Forms.Keys)
        Me.DisableToolStripMenuItem.Size = New System.Drawing.Size(201, 22)
        Me.DisableToolStripMenuItem.Text = "Disable"
        Me.DisableToolStripMenuItem.Visible = False
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "bullet_square_red.png")
        Me.ImageList1.Images.SetKeyName(1, "bullet_square_grey.png")
        '
        'UserControlBreakpoint
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.DataGridViewXBreakpoint)
        Me.Controls.Add(Me.Toolbar1)
        Me.Name = "UserControlBreakpoint"
        Me.Size = New System.Drawing.Size(600, 159)
        CType(Me.Toolbar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataGridViewXBreakpoint, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Toolbar1 As DevComponents.DotNetBar.Bar
    Friend WithEvents ButtonItemRemoveSelected As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents DataGridViewXBreakpoint As DevComponents.DotNetBar.Controls.DataGridViewX
    Friend WithEvents ButtonItemColumns As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ButtonItemId As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ButtonItemScript As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ButtonItemCommand As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ButtonItemVariable As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ButtonItemLine As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ButtonItemColumn As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ButtonItemAction As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ButtonItemAccessMode As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ButtonItemEnableSelected As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ButtonItemDisableSelected As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents RemoveToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents EnableToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DisableToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ButtonItemAdd As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents AddToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CheckBoxItemCurrentEditor As DevComponents.DotNetBar.CheckBoxItem
    Friend WithEvents EnabledState As System.Windows.Forms.DataGridViewImageColumn
    Friend WithEvents Id As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Script As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Command As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Variable As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Line As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Action As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents HitCount As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Accessmode As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
