<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormNewSQLTask
    Inherits DevComponents.DotNetBar.Office2007Form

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
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormNewSQLTask))
        Me.RichTextBox1 = New System.Windows.Forms.RichTextBox()
        Me.DataGridViewXParameter = New DevComponents.DotNetBar.Controls.DataGridViewX()
        Me.ColumnName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnType = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnDefault = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnAssign = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.CheckBoxConfirm = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.CheckBoxLog = New DevComponents.DotNetBar.Controls.CheckBoxX()
        Me.ButtonCancel = New DevComponents.DotNetBar.ButtonX()
        Me.ButtonOK = New DevComponents.DotNetBar.ButtonX()
        Me.LabelX1 = New DevComponents.DotNetBar.LabelX()
        Me.LabelX2 = New DevComponents.DotNetBar.LabelX()
        Me.LabelX3 = New DevComponents.DotNetBar.LabelX()
        Me.LabelX4 = New DevComponents.DotNetBar.LabelX()
        Me.TextBoxTaskname = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.TextBoxDescription = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.TextBoxXTaskKey = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.LabelX5 = New DevComponents.DotNetBar.LabelX()
        CType(Me.DataGridViewXParameter, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'RichTextBox1
        '
        Me.RichTextBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.RichTextBox1.Location = New System.Drawing.Point(12, 332)
        Me.RichTextBox1.Name = "RichTextBox1"
        Me.RichTextBox1.ReadOnly = True
        Me.RichTextBox1.Size = New System.Drawing.Size(413, 108)
        Me.RichTextBox1.TabIndex = 5
        Me.RichTextBox1.Text = My.Resources.Messages.txtTrial1
        Me.RichTextBox1.WordWrap = False
        '
        'DataGridViewXParameter
        '
        Me.DataGridViewXParameter.AllowUserToAddRows = False
        Me.DataGridViewXParameter.AllowUserToDeleteRows = False
        Me.DataGridViewXParameter.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DataGridViewXParameter.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridViewXParameter.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ColumnName, Me.ColumnType, Me.ColumnDefault, Me.ColumnAssign})
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DataGridViewXParameter.DefaultCellStyle = DataGridViewCellStyle1
        Me.DataGridViewXParameter.GridColor = System.Drawing.Color.FromArgb(CType(CType(208, Byte), Integer), CType(CType(215, Byte), Integer), CType(CType(229, Byte), Integer))
        Me.DataGridViewXParameter.Location = New System.Drawing.Point(13, 205)
        Me.DataGridViewXParameter.MultiSelect = False
        Me.DataGridViewXParameter.Name = "DataGridViewXParameter"
        Me.DataGridViewXParameter.RowHeadersVisible = False
        Me.DataGridViewXParameter.Size = New System.Drawing.Size(413, 95)
        Me.DataGridViewXParameter.TabIndex = 4
        '
        'ColumnName
        '
        Me.ColumnName.HeaderText = "Name"
        Me.ColumnName.Name = "ColumnName"
        Me.ColumnName.Width = 80
        '
        'ColumnType
        '
        Me.ColumnType.HeaderText = "Type"
        Me.ColumnType.Name = "ColumnType"
        Me.ColumnType.Width = 80
        '
        'ColumnDefault
        '
        Me.ColumnDefault.HeaderText = "Default"
        Me.ColumnDefault.Name = "ColumnDefault"
        Me.ColumnDefault.Width = 80
        '
        'ColumnAssign
        '
        Me.ColumnAssign.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.ColumnAssign.HeaderText = "Binding"
        Me.ColumnAssign.Name = "ColumnAssign"
        Me.ColumnAssign.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ColumnAssign.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.CheckBoxConfirm)
        Me.Panel1.Controls.Add(Me.CheckBoxLog)
        Me.Panel1.Controls.Add(Me.ButtonCancel)
        Me.Panel1.Controls.Add(Me.ButtonOK)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 446)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(437, 63)
        Me.Panel1.TabIndex = 16
        '
        'CheckBoxConfirm
        '
        Me.CheckBoxConfirm.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.CheckBoxConfirm.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.CheckBoxConfirm.Checked = True
        Me.CheckBoxConfirm.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxConfirm.CheckValue = "Y"
        Me.CheckBoxConfirm.Location = New System.Drawing.Point(12, 5)
        Me.CheckBoxConfirm.Name = "CheckBoxConfirm"
        Me.CheckBoxConfirm.Size = New System.Drawing.Size(143, 23)
        Me.CheckBoxConfirm.Style = CType(8, DevComponents.DotNetBar.eDotNetBarStyle)
        Me.CheckBoxConfirm.TabIndex = 6
        Me.CheckBoxConfirm.Text = "Confirm before executing"
        '
        'CheckBoxLog
        '
        Me.CheckBoxLog.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.CheckBoxLog.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.CheckBoxLog.Location = New System.Drawing.Point(12, 28)
        Me.CheckBoxLog.Name = "CheckBoxLog"
        Me.CheckBoxLog.Size = New System.Drawing.Size(143, 23)
        Me.CheckBoxLog.Style = CType(8, DevComponents.DotNetBar.eDotNetBarStyle)
        Me.CheckBoxLog.TabIndex = 7
        Me.CheckBoxLog.Text = "Queue output to log"
        '
        'ButtonCancel
        '
        Me.ButtonCancel.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonCancel.ColorTable = CType(3, DevComponents.DotNetBar.eButtonColor)
        Me.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonCancel.Location = New System.Drawing.Point(350, 28)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Size = New System.Drawing.Size(75, 23)
        Me.ButtonCancel.Style = CType(8, DevComponents.DotNetBar.eDotNetBarStyle)
        Me.ButtonCancel.TabIndex = 9
        Me.ButtonCancel.Text = "Cancel"
        '
        'ButtonOK
        '
        Me.ButtonOK.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonOK.ColorTable = CType(3, DevComponents.DotNetBar.eButtonColor)
        Me.ButtonOK.Location = New System.Drawing.Point(269, 28)
        Me.ButtonOK.Name = "ButtonOK"
        Me.ButtonOK.Size = New System.Drawing.Size(75, 23)
        Me.ButtonOK.Style = CType(8, DevComponents.DotNetBar.eDotNetBarStyle)
        Me.ButtonOK.TabIndex = 8
        Me.ButtonOK.Text = "OK"
        '
        'LabelX1
        '
        Me.LabelX1.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LabelX1.Location = New System.Drawing.Point(12, 1)
        Me.LabelX1.Name = "LabelX1"
        Me.LabelX1.Size = New System.Drawing.Size(69, 20)
        Me.LabelX1.TabIndex = 17
        Me.LabelX1.Text = "Task name:"
        '
        'LabelX2
        '
        Me.LabelX2.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LabelX2.Location = New System.Drawing.Point(12, 105)
        Me.LabelX2.Name = "LabelX2"
        Me.LabelX2.Size = New System.Drawing.Size(69, 20)
        Me.LabelX2.TabIndex = 18
        Me.LabelX2.Text = "Description:"
        '
        'LabelX3
        '
        Me.LabelX3.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LabelX3.Location = New System.Drawing.Point(12, 179)
        Me.LabelX3.Name = "LabelX3"
        Me.LabelX3.Size = New System.Drawing.Size(69, 20)
        Me.LabelX3.TabIndex = 19
        Me.LabelX3.Text = "Parameters:"
        '
        'LabelX4
        '
        Me.LabelX4.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LabelX4.Location = New System.Drawing.Point(13, 306)
        Me.LabelX4.Name = "LabelX4"
        Me.LabelX4.Size = New System.Drawing.Size(69, 20)
        Me.LabelX4.TabIndex = 20
        Me.LabelX4.Text = "Script:"
        '
        'TextBoxTaskname
        '
        Me.TextBoxTaskname.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        '
        '
        '
        Me.TextBoxTaskname.Border.Class = "TextBoxBorder"
        Me.TextBoxTaskname.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.TextBoxTaskname.Location = New System.Drawing.Point(13, 27)
        Me.TextBoxTaskname.Name = "TextBoxTaskname"
        Me.TextBoxTaskname.Size = New System.Drawing.Size(413, 20)
        Me.TextBoxTaskname.TabIndex = 1
        '
        'TextBoxDescription
        '
        Me.TextBoxDescription.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        '
        '
        '
        Me.TextBoxDescription.Border.Class = "TextBoxBorder"
        Me.TextBoxDescription.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.TextBoxDescription.Location = New System.Drawing.Point(12, 131)
        Me.TextBoxDescription.Multiline = True
        Me.TextBoxDescription.Name = "TextBoxDescription"
        Me.TextBoxDescription.Size = New System.Drawing.Size(414, 42)
        Me.TextBoxDescription.TabIndex = 3
        '
        'TextBoxXTaskKey
        '
        Me.TextBoxXTaskKey.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        '
        '
        '
        Me.TextBoxXTaskKey.Border.Class = "TextBoxBorder"
        Me.TextBoxXTaskKey.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.TextBoxXTaskKey.Location = New System.Drawing.Point(13, 79)
        Me.TextBoxXTaskKey.Name = "TextBoxXTaskKey"
        Me.TextBoxXTaskKey.Size = New System.Drawing.Size(413, 20)
        Me.TextBoxXTaskKey.TabIndex = 2
        '
        'LabelX5
        '
        Me.LabelX5.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LabelX5.Location = New System.Drawing.Point(13, 53)
        Me.LabelX5.Name = "LabelX5"
        Me.LabelX5.Size = New System.Drawing.Size(52, 20)
        Me.LabelX5.TabIndex = 22
        Me.LabelX5.Text = "Task Key:"
        '
        'FormNewSQLTask
        '
        Me.AcceptButton = Me.ButtonOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.ButtonCancel
        Me.ClientSize = New System.Drawing.Size(437, 509)
        Me.Controls.Add(Me.TextBoxXTaskKey)
        Me.Controls.Add(Me.LabelX5)
        Me.Controls.Add(Me.TextBoxDescription)
        Me.Controls.Add(Me.TextBoxTaskname)
        Me.Controls.Add(Me.LabelX4)
        Me.Controls.Add(Me.LabelX3)
        Me.Controls.Add(Me.LabelX2)
        Me.Controls.Add(Me.LabelX1)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.DataGridViewXParameter)
        Me.Controls.Add(Me.RichTextBox1)
        Me.EnableGlass = False
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(350, 500)
        Me.Name = "FormNewSQLTask"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "SQL Server Folder Task"
        CType(Me.DataGridViewXParameter, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents RichTextBox1 As System.Windows.Forms.RichTextBox
    Friend WithEvents DataGridViewXParameter As DevComponents.DotNetBar.Controls.DataGridViewX
    Friend WithEvents ColumnName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnType As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnDefault As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnAssign As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents CheckBoxConfirm As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents CheckBoxLog As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents ButtonCancel As DevComponents.DotNetBar.ButtonX
    Friend WithEvents ButtonOK As DevComponents.DotNetBar.ButtonX
    Friend WithEvents LabelX1 As DevComponents.DotNetBar.LabelX
    Friend WithEvents LabelX2 As DevComponents.DotNetBar.LabelX
    Friend WithEvents LabelX3 As DevComponents.DotNetBar.LabelX
    Friend WithEvents LabelX4 As DevComponents.DotNetBar.LabelX
    Friend WithEvents TextBoxTaskname As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents TextBoxDescription As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents TextBoxXTaskKey As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents LabelX5 As DevComponents.DotNetBar.LabelX

End Class
