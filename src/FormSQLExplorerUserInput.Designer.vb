<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormSQLExplorerUserInput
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
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormSQLExplorerUserInput))
        Me.DataGridViewXParameter = New DevComponents.DotNetBar.Controls.DataGridViewX()
        Me.ColumnName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnType = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnDefault = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnAssign = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.ButtonCancel = New DevComponents.DotNetBar.ButtonX()
        Me.ButtonOK = New DevComponents.DotNetBar.ButtonX()
        CType(Me.DataGridViewXParameter, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'DataGridViewXParameter
        '
        Me.DataGridViewXParameter.AllowUserToAddRows = False
        Me.DataGridViewXParameter.AllowUserToDeleteRows = False
        Me.DataGridViewXParameter.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DataGridViewXParameter.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridViewXParameter.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ColumnName, Me.ColumnType, Me.ColumnDefault, Me.ColumnAssign})
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DataGridViewXParameter.DefaultCellStyle = DataGridViewCellStyle2
        Me.DataGridViewXParameter.GridColor = System.Drawing.Color.FromArgb(CType(CType(208, Byte), Integer), CType(CType(215, Byte), Integer), CType(CType(229, Byte), Integer))
        Me.DataGridViewXParameter.Location = New System.Drawing.Point(4, 12)
        Me.DataGridViewXParameter.MultiSelect = False
        Me.DataGridViewXParameter.Name = "DataGridViewXParameter"
        Me.DataGridViewXParameter.RowHeadersVisible = False
        Me.DataGridViewXParameter.Size = New System.Drawing.Size(410, 251)
        Me.DataGridViewXParameter.TabIndex = 2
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
        Me.ColumnAssign.HeaderText = "Value"
        Me.ColumnAssign.Name = "ColumnAssign"
        Me.ColumnAssign.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.ButtonCancel)
        Me.Panel1.Controls.Add(Me.ButtonOK)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 277)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(419, 43)
        Me.Panel1.TabIndex = 16
        '
        'ButtonCancel
        '
        Me.ButtonCancel.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonCancel.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonCancel.Location = New System.Drawing.Point(332, 8)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Size = New System.Drawing.Size(75, 23)
        Me.ButtonCancel.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.ButtonCancel.TabIndex = 1
        Me.ButtonCancel.Text = "Cancel"
        '
        'ButtonOK
        '
        Me.ButtonOK.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonOK.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.ButtonOK.Location = New System.Drawing.Point(251, 8)
        Me.ButtonOK.Name = "ButtonOK"
        Me.ButtonOK.Size = New System.Drawing.Size(75, 23)
        Me.ButtonOK.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.ButtonOK.TabIndex = 0
        Me.ButtonOK.Text = "OK"
        '
        'FormSystemExplorerUserInput
        '
        Me.AcceptButton = Me.ButtonOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.ButtonCancel
        Me.ClientSize = New System.Drawing.Size(419, 320)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.DataGridViewXParameter)
        Me.DoubleBuffered = True
        Me.EnableGlass = False
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormSystemExplorerUserInput"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Specify required user values for parameters"
        CType(Me.DataGridViewXParameter, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents DataGridViewXParameter As DevComponents.DotNetBar.Controls.DataGridViewX
    Friend WithEvents ColumnName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnType As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnDefault As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnAssign As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents ButtonCancel As DevComponents.DotNetBar.ButtonX
    Friend WithEvents ButtonOK As DevComponents.DotNetBar.ButtonX
End Class
