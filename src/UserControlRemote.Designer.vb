<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UserControlRemote
    Inherits System.Windows.Forms.UserControl

    'UserControl1 overrides dispose to clean up the component list.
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
        Me.ToolStrip1 = New DevComponents.DotNetBar.Bar()
        Me.ToolStripButtonAdd = New DevComponents.DotNetBar.ButtonItem()
        Me.ToolStripButtonDelete = New DevComponents.DotNetBar.ButtonItem()
        Me.ToolStripButtonEdit = New DevComponents.DotNetBar.ButtonItem()
        Me.ToolStripButtonInteractive = New DevComponents.DotNetBar.ButtonItem()
        Me.ToolStripButtonDisconnect = New DevComponents.DotNetBar.ButtonItem()
        Me.ToolStripButtonMoveUp = New DevComponents.DotNetBar.ButtonItem()
        Me.ToolStripButtonMoveDown = New DevComponents.DotNetBar.ButtonItem()
        Me.ToolStripButtonHelp = New DevComponents.DotNetBar.ButtonItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.DataGridViewXRemote = New System.Windows.Forms.DataGridView()
        Me.Column1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column2 = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.ContextMenuStrip2 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.AddToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.AddToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DeleteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EditToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator()
        Me.InteractiveToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EndInteractiveSessionToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MoveUpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MoveDownToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SuperTooltip1 = New DevComponents.DotNetBar.SuperTooltip()
        CType(Me.ToolStrip1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataGridViewXRemote, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ContextMenuStrip2.SuspendLayout()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'ToolStrip1
        '
        Me.ToolStrip1.ColorScheme.BarBackground = System.Drawing.SystemColors.Control
        Me.ToolStrip1.ColorScheme.BarBackground2 = System.Drawing.SystemColors.Control
        Me.ToolStrip1.Dock = System.Windows.Forms.DockStyle.Top
        Me.ToolStrip1.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ToolStripButtonAdd, Me.ToolStripButtonDelete, Me.ToolStripButtonEdit, Me.ToolStripButtonInteractive, Me.ToolStripButtonDisconnect, Me.ToolStripButtonMoveUp, Me.ToolStripButtonMoveDown, Me.ToolStripButtonHelp})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(322, 25)
        Me.ToolStrip1.Stretch = True
        Me.ToolStrip1.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.ToolStrip1.TabIndex = 3
        Me.ToolStrip1.TabStop = False
        '
        'ToolStripButtonAdd
        '
        Me.ToolStripButtonAdd.Image = My.Resources.Resources.earth_add
        Me.ToolStripButtonAdd.Name = "ToolStripButtonAdd"
        Me.ToolStripButtonAdd.Text = "Add Configuration"
        Me.ToolStripButtonAdd.Tooltip = "Add remoting configuration"
        '
        'ToolStripButtonDelete
        '
        Me.ToolStripButtonDelete.Enabled = False
        Me.ToolStripButtonDelete.Image = My.Resources.Resources.earth_delete
        Me.ToolStripButtonDelete.Name = "ToolStripButtonDelete"
        Me.ToolStripButtonDelete.Text = "Delete Configuration"
        Me.ToolStripButtonDelete.Tooltip = "Delete remoting configuration"
        '
        'ToolStripButtonEdit
        '
        Me.ToolStripButtonEdit.Enabled = False
        Me.ToolStripButtonEdit.Image = My.Resources.Resources.earth_view
        Me.ToolStripButtonEdit.Name = "ToolStripButtonEdit"
        Me.ToolStripButtonEdit.Text = "Edit Configuration"
        Me.ToolStripButtonEdit.Tooltip = "Edit remoting configuration"
        '
        'ToolStripButtonInteractive
        '
        Me.ToolStripButtonInteractive.BeginGroup = True
        Me.ToolStripButtonInteractive.Enabled = False
        Me.ToolStripButtonInteractive.Image = My.Resources.Resources.console_network
        Me.ToolStripButtonInteractive.Name = "ToolStripButtonInteractive"
        Me.ToolStripButtonInteractive.Text = "Start Interactive Session"
        Me.ToolStripButtonInteractive.Tooltip = "Start interactive session"
        '
        'ToolStripButtonDisconnect
        '
        Me.ToolStripButtonDisconnect.Enabled = False
        Me.ToolStripButtonDisconnect.Image = My.Resources.Resources.console_network_dis
        Me.ToolStripButtonDisconnect.Name = "ToolStripButtonDisconnect"
        Me.ToolStripButtonDisconnect.Text = "End Interactive Session"
        Me.ToolStripButtonDisconnect.Tooltip = "End interactive session"
        '
        'ToolStripButtonMoveUp
        '
        Me.ToolStripButtonMoveUp.Enabled = False
        Me.ToolStripButtonMoveUp.Image = My.Resources.Resources.arrow_up_blue
        Me.ToolStripButtonMoveUp.Name = "ToolStripButtonMoveUp"
        Me.ToolStripButtonMoveUp.Text = "Move UP"
        Me.ToolStripButtonMoveUp.Tooltip = "Move remoting configuration up"
        '
        'ToolStripButtonMoveDown
        '
        Me.ToolStripButtonMoveDown.Enabled = False
        Me.ToolStripButtonMoveDown.Image = My.Resources.Resources.arrow_down_blue
        Me.ToolStripButtonMoveDown.Name = "ToolStripButtonMoveDown"
        Me.ToolStripButtonMoveDown.Text = "Move Down"
        Me.ToolStripButtonMoveDown.Tooltip = "Move remoting configuration down"
        '
        'ToolStripButtonHelp
        '
        Me.ToolStripButtonHelp.Image = My.Resources.Resources.help2
        Me.ToolStripButtonHelp.ItemAlignment = DevComponents.DotNetBar.eItemAlignment.Far
        Me.ToolStripButtonHelp.Name = "ToolStripButtonHelp"
        Me.ToolStripButtonHelp.Text = "Help"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 25)
        '
        'DataGridViewXRemote
        '
        Me.DataGridViewXRemote.AllowUserToAddRows = False
        Me.DataGridViewXRemote.AllowUserToDeleteRows = False
        Me.DataGridViewXRemote.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridViewXRemote.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column1, Me.Column2})
        Me.DataGridViewXRemote.ContextMenuStrip = Me.ContextMenuStrip2
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DataGridViewXRemote.DefaultCellStyle = DataGridViewCellStyle1
        Me.DataGridViewXRemote.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DataGridViewXRemote.GridColor = System.Drawing.Color.FromArgb(CType(CType(208, Byte), Integer), CType(CType(215, Byte), Integer), CType(CType(229, Byte), Integer))
        Me.DataGridViewXRemote.Location = New System.Drawing.Point(0, 25)
        Me.DataGridViewXRemote.MultiSelect = False
        Me.DataGridViewXRemote.Name = "DataGridViewXRemote"
        Me.DataGridViewXRemote.RowHeadersVisible = False
        Me.DataGridViewXRemote.RowTemplate.ContextMenuStrip = Me.ContextMenuStrip1
        Me.DataGridViewXRemote.RowTemplate.DefaultCellStyle.SelectionBackColor = System.Drawing.Color.MidnightBlue
        Me.DataGridViewXRemote.RowTemplate.DefaultCellStyle.SelectionForeColor = System.Drawing.Color.White
        Me.DataGridViewXRemote.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DataGridViewXRemote.Size = New System.Drawing.Size(322, 299)
        Me.DataGridViewXRemote.TabIndex = 2
        '
        'Column1
        '
        Me.Column1.HeaderText = "Name"
        Me.Column1.Name = "Column1"
        '
        'Column2
        '
        Me.Column2.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.Column2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Column2.HeaderText = "Computers"
        Me.Column2.Name = "Column2"
        '
        'ContextMenuStrip2
        '
        Me.ContextMenuStrip2.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AddToolStripMenuItem1})
        Me.ContextMenuStrip2.Name = "ContextMenuStrip2"
        Me.ContextMenuStrip2.Size = New System.Drawing.Size(174, 26)
        '
        'AddToolStripMenuItem1
        '
        Me.AddToolStripMenuItem1.Image = My.Resources.Resources.earth_add
        Me.AddToolStripMenuItem1.Name = "AddToolStripMenuItem1"
        Me.AddToolStripMenuItem1.Size = New System.Drawing.Size(173, 22)
        Me.AddToolStripMenuItem1.Text = "Add Configuration"
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AddToolStripMenuItem, Me.DeleteToolStripMenuItem, Me.EditToolStripMenuItem, Me.ToolStripMenuItem1, Me.InteractiveToolStripMenuItem, Me.EndInteractiveSessionToolStripMenuItem, Me.MoveUpToolStripMenuItem, Me.MoveDownToolStripMenuItem})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(199, 164)
        '
        'AddToolStripMenuItem
        '
        Me.AddToolStripMenuItem.Image = My.Resources.Resources.earth_add
        Me.AddToolStripMenuItem.Name = "AddToolStripMenuItem"
        Me.AddToolStripMenuItem.Size = New System.Drawing.Size(198, 22)
        Me.AddToolStripMenuItem.Text = "Add Configuration"
        '
        'DeleteToolStripMenuItem
        '
        Me.DeleteToolStripMenuItem.Image = My.Resources.Resources.earth_delete
        Me.DeleteToolStripMenuItem.Name = "DeleteToolStripMenuItem"
        Me.DeleteToolStripMenuItem.Size = New System.Drawing.Size(198, 22)
        Me.DeleteToolStripMenuItem.Text = "Delete Configuration"
        '
        'EditToolStripMenuItem
        '
        Me.EditToolStripMenuItem.Image = My.Resources.Resources.earth_view
        Me.EditToolStripMenuItem.Name = "EditToolStripMenuItem"
        Me.EditToolStripMenuItem.Size = New System.Drawing.Size(198, 22)
        Me.EditToolStripMenuItem.Text = "Edit Configuration"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(195, 6)
        '
        'InteractiveToolStripMenuItem
        '
        Me.InteractiveToolStripMenuItem.Image = My.Resources.Resources.console_network
        Me.InteractiveToolStripMenuItem.Name = "InteractiveToolStripMenuItem"
        Me.InteractiveToolStripMenuItem.Size = New System.Drawing.Size(198, 22)
        Me.InteractiveToolStripMenuItem.Text = "Start Interactive Session"
        Me.InteractiveToolStripMenuItem.ToolTipText = "Start Interactive Session"
        '
        'EndInteractiveSessionToolStripMenuItem
        '
        Me.EndInteractiveSessionToolStripMenuItem.Image = My.Resources.Resources.console_network_dis
        Me.EndInteractiveSessionToolStripMenuItem.Name = "EndInteractiveSessionToolStripMenuItem"
        Me.EndInteractiveSessionToolStripMenuItem.Size = New System.Drawing.Size(198, 22)
        Me.EndInteractiveSessionToolStripMenuItem.Text = "End Interactive Session"
        Me.EndInteractiveSessionToolStripMenuItem.ToolTipText = "End Interactive Session"
        '
        'MoveUpToolStripMenuItem
        '
        Me.MoveUpToolStripMenuItem.Image = My.Resources.Resources.arrow_up_blue
        Me.MoveUpToolStripMenuItem.Name = "MoveUpToolStripMenuItem"
        Me.MoveUpToolStripMenuItem.Size = New System.Drawing.Size(198, 22)
        Me.MoveUpToolStripMenuItem.Text = "Move Up"
        Me.MoveUpToolStripMenuItem.ToolTipText = "Move Up"
        '
        'MoveDownToolStripMenuItem
        '
        Me.MoveDownToolStripMenuItem.Image = My.Resources.Resources.arrow_down_blue
        Me.MoveDownToolStripMenuItem.Name = "MoveDownToolStripMenuItem"
        Me.MoveDownToolStripMenuItem.Size = New System.Drawing.Size(198, 22)
        Me.MoveDownToolStripMenuItem.Text = "Move Down"
        Me.MoveDownToolStripMenuItem.ToolTipText = "Move Down"
        '
        'SuperTooltip1
        '
        Me.SuperTooltip1.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        '
        'UserControlRemote
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.DataGridViewXRemote)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Name = "UserControlRemote"
        Me.Size = New System.Drawing.Size(322, 324)
        CType(Me.ToolStrip1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataGridViewXRemote, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ContextMenuStrip2.ResumeLayout(False)
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ToolStrip1 As DevComponents.DotNetBar.Bar
    Friend WithEvents ToolStripButtonAdd As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ToolStripButtonDelete As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ToolStripButtonEdit As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ToolStripButtonInteractive As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents DataGridViewXRemote As System.Windows.Forms.DataGridView
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents AddToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DeleteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EditToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents InteractiveToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContextMenuStrip2 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents AddToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripButtonDisconnect As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents EndInteractiveSessionToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Column1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column2 As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents SuperTooltip1 As DevComponents.DotNetBar.SuperTooltip
    Friend WithEvents MoveUpToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MoveDownToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripButtonMoveUp As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ToolStripButtonMoveDown As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ToolStripButtonHelp As DevComponents.DotNetBar.ButtonItem

End Class
