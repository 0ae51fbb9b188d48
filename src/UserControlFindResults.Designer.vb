<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UserControlFindResults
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
        Me.Toolbar1 = New DevComponents.DotNetBar.Bar()
        Me.ButtonItemUp = New DevComponents.DotNetBar.ButtonItem()
        Me.ButtonItemLeft = New DevComponents.DotNetBar.ButtonItem()
        Me.ButtonItemRight = New DevComponents.DotNetBar.ButtonItem()
        Me.ButtonItemClearAll = New DevComponents.DotNetBar.ButtonItem()
        Me.ButtonItemStop = New DevComponents.DotNetBar.ButtonItem()
        Me.lstFindResults = New DevComponents.DotNetBar.Controls.ListViewEx()
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader()
        CType(Me.Toolbar1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Toolbar1
        '
        Me.Toolbar1.AntiAlias = True
        Me.Toolbar1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Toolbar1.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.Toolbar1.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ButtonItemUp, Me.ButtonItemLeft, Me.ButtonItemRight, Me.ButtonItemClearAll, Me.ButtonItemStop})
        Me.Toolbar1.Location = New System.Drawing.Point(0, 0)
        Me.Toolbar1.Name = "Toolbar1"
        Me.Toolbar1.RoundCorners = False
        Me.Toolbar1.Size = New System.Drawing.Size(600, 25)
        Me.Toolbar1.Stretch = True
        Me.Toolbar1.Style = DevComponents.DotNetBar.eDotNetBarStyle.Metro
        Me.Toolbar1.TabIndex = 0
        Me.Toolbar1.TabStop = False
        Me.Toolbar1.Text = "Bar1"
        '
        'ButtonItemUp
        '
        Me.ButtonItemUp.Enabled = False
        Me.ButtonItemUp.Image = My.Resources.Resources.nav_up_green
        Me.ButtonItemUp.Name = "ButtonItemUp"
        Me.ButtonItemUp.Text = "ButtonItemUp"
        Me.ButtonItemUp.Tooltip = "Go to current line"
        '
        'ButtonItemLeft
        '
        Me.ButtonItemLeft.BeginGroup = True
        Me.ButtonItemLeft.Enabled = False
        Me.ButtonItemLeft.Image = My.Resources.Resources.nav_left_green
        Me.ButtonItemLeft.Name = "ButtonItemLeft"
        Me.ButtonItemLeft.Text = "ButtonItem1"
        Me.ButtonItemLeft.Tooltip = "Go to previous line"
        '
        'ButtonItemRight
        '
        Me.ButtonItemRight.Enabled = False
        Me.ButtonItemRight.Image = My.Resources.Resources.nav_right_green
        Me.ButtonItemRight.Name = "ButtonItemRight"
        Me.ButtonItemRight.Text = "ButtonItem1"
        Me.ButtonItemRight.Tooltip = "Go to next line"
        '
        'ButtonItemClearAll
        '
        Me.ButtonItemClearAll.BeginGroup = True
        Me.ButtonItemClearAll.Enabled = False
        Me.ButtonItemClearAll.Image = My.Resources.Resources.view_delete
        Me.ButtonItemClearAll.Name = "ButtonItemClearAll"
        Me.ButtonItemClearAll.Text = "ButtonItem1"
        Me.ButtonItemClearAll.Tooltip = "Clear all"
        '
        'ButtonItemStop
        '
        Me.ButtonItemStop.BeginGroup = True
        Me.ButtonItemStop.Enabled = False
        Me.ButtonItemStop.Image = My.Resources.Resources.stop_16
        Me.ButtonItemStop.Name = "ButtonItemStop"
        Me.ButtonItemStop.Text = "ButtonItem1"
        Me.ButtonItemStop.Tooltip = "Cancel background find"
        '
        'lstFindResults
        '
        '
        '
        '
        Me.lstFindResults.Border.Class = "ListViewBorder"
        Me.lstFindResults.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.lstFindResults.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1})
        Me.lstFindResults.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstFindResults.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.lstFindResults.Location = New System.Drawing.Point(0, 25)
        Me.lstFindResults.MultiSelect = False
        Me.lstFindResults.Name = "lstFindResults"
        Me.lstFindResults.Size = New System.Drawing.Size(600, 134)
        Me.lstFindResults.TabIndex = 1
        Me.lstFindResults.UseCompatibleStateImageBehavior = False
        Me.lstFindResults.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = My.Resources.Messages.txtTrial3
        Me.ColumnHeader1.Width = 5000
        '
        'UserControlFindResults
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.lstFindResults)
        Me.Controls.Add(Me.Toolbar1)
        Me.Name = "UserControlFindResults"
        Me.Size = New System.Drawing.Size(600, 159)
        CType(Me.Toolbar1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Toolbar1 As DevComponents.DotNetBar.Bar
    Friend WithEvents lstFindResults As DevComponents.DotNetBar.Controls.ListViewEx
    Friend WithEvents ButtonItemUp As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ButtonItemLeft As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ButtonItemRight As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ButtonItemClearAll As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ButtonItemStop As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader

End Class
