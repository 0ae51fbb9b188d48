<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UserControlSnippets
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(UserControlSnippets))
        Me.ToolStripButtonRefresh = New DevComponents.DotNetBar.ButtonItem()
        Me.ToolStrip1 = New DevComponents.DotNetBar.Bar()
        Me.ComboItem1 = New DevComponents.Editors.ComboItem()
        Me.ComboItem2 = New DevComponents.Editors.ComboItem()
        Me.FolderView1 = New PSP.FolderView()
        CType(Me.ToolStrip1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ToolStripButtonRefresh
        '
        Me.ToolStripButtonRefresh.Image = CType(resources.GetObject("ToolStripButtonRefresh.Image"), System.Drawing.Image)
        Me.ToolStripButtonRefresh.Name = "ToolStripButtonRefresh"
        Me.ToolStripButtonRefresh.Text = "ToolStripButton1"
        '
        'ToolStrip1
        '
        Me.ToolStrip1.ColorScheme.BarBackground = System.Drawing.SystemColors.Control
        Me.ToolStrip1.ColorScheme.BarBackground2 = System.Drawing.SystemColors.Control
        Me.ToolStrip1.Dock = System.Windows.Forms.DockStyle.Top
        Me.ToolStrip1.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ToolStripButtonRefresh})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(376, 25)
        Me.ToolStrip1.Stretch = True
        Me.ToolStrip1.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.ToolStrip1.TabIndex = 3
        Me.ToolStrip1.TabStop = False
        '
        'ComboItem1
        '
        Me.ComboItem1.Text = "User"
        '
        'ComboItem2
        '
        Me.ComboItem2.Text = "System"
        '
        'FolderView1
        '
        Me.FolderView1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FolderView1.FolderType = PSP.FolderView.SnippetType.UserDefined
        Me.FolderView1.Location = New System.Drawing.Point(0, 25)
        Me.FolderView1.Name = "FolderView1"
        Me.FolderView1.Size = New System.Drawing.Size(376, 360)
        Me.FolderView1.TabIndex = 4
        '
        'UserControlSnippets
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.FolderView1)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Name = "UserControlSnippets"
        Me.Size = New System.Drawing.Size(376, 385)
        CType(Me.ToolStrip1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ToolStripButtonRefresh As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ToolStrip1 As DevComponents.DotNetBar.Bar
    Friend WithEvents ComboItem1 As DevComponents.Editors.ComboItem
    Friend WithEvents ComboItem2 As DevComponents.Editors.ComboItem
    Friend WithEvents FolderView1 As PSP.FolderView

End Class
