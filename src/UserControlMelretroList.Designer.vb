<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UserControlMelretroList
    Inherits System.Windows.Forms.UserControl

    'UserControl 重写 Dispose，以清理组件列表。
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

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。  
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.PanelExFeature = New DevComponents.DotNetBar.PanelEx()
        Me.BarGroup = New DevComponents.DotNetBar.Bar()
        Me.ButtonItemSQL = New DevComponents.DotNetBar.ButtonItem()
        Me.ButtonItemSharePoint = New DevComponents.DotNetBar.ButtonItem()
        Me.ButtonItemServerBackup = New DevComponents.DotNetBar.ButtonItem()
        CType(Me.BarGroup, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PanelExFeature
        '
        Me.PanelExFeature.AutoScroll = True
        Me.PanelExFeature.CanvasColor = System.Drawing.SystemColors.Control
        Me.PanelExFeature.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.VS2005
        Me.PanelExFeature.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelExFeature.Location = New System.Drawing.Point(0, 38)
        Me.PanelExFeature.Name = "PanelExFeature"
        Me.PanelExFeature.Size = New System.Drawing.Size(612, 393)
        '
        '
        '
        Me.PanelExFeature.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.PanelExFeature.Style.BackColor1.Color = System.Drawing.Color.Transparent
        Me.PanelExFeature.Style.BackColor2.Color = System.Drawing.Color.Transparent
        Me.PanelExFeature.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.PanelExFeature.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.PanelExFeature.Style.GradientAngle = 90
        Me.PanelExFeature.TabIndex = 1
        '
        'BarGroup
        '
        Me.BarGroup.AccessibleDescription = "Bar1 (Bar1)"
        Me.BarGroup.AccessibleName = "Bar1"
        Me.BarGroup.AccessibleRole = System.Windows.Forms.AccessibleRole.ToolBar
        Me.BarGroup.AntiAlias = True
        Me.BarGroup.BackColor = System.Drawing.Color.Transparent
        Me.BarGroup.ColorScheme.BarBackground = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(252, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.BarGroup.ColorScheme.ExplorerBarBackground = System.Drawing.Color.White
        Me.BarGroup.ColorScheme.ExplorerBarBackground2 = System.Drawing.Color.Transparent
        Me.BarGroup.ColorScheme.ItemBackground = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(252, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.BarGroup.ColorScheme.ItemBackground2 = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(252, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.BarGroup.ColorScheme.ItemCheckedBackground = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(252, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.BarGroup.ColorScheme.ItemCheckedBackground2 = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(252, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.BarGroup.ColorScheme.ItemHotBackground = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(252, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.BarGroup.ColorScheme.ItemHotBackground2 = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(252, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.BarGroup.ColorScheme.ItemPressedBackground = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(252, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.BarGroup.ColorScheme.MenuBarBackground = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(252, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.BarGroup.ColorScheme.MenuBarBackground2 = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(252, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.BarGroup.Dock = System.Windows.Forms.DockStyle.Top
        Me.BarGroup.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BarGroup.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ButtonItemSQL, Me.ButtonItemSharePoint, Me.ButtonItemServerBackup})
        Me.BarGroup.ItemSpacing = 9
        Me.BarGroup.Location = New System.Drawing.Point(0, 0)
        Me.BarGroup.Name = "BarGroup"
        Me.BarGroup.PaddingBottom = 0
        Me.BarGroup.PaddingLeft = 5
        Me.BarGroup.PaddingRight = 0
        Me.BarGroup.PaddingTop = 0
        Me.BarGroup.Size = New System.Drawing.Size(612, 38)
        Me.BarGroup.Stretch = True
        Me.BarGroup.Style = DevComponents.DotNetBar.eDotNetBarStyle.VS2005
        Me.BarGroup.TabIndex = 0
        Me.BarGroup.TabStop = False
        '
        'ButtonItemSQL
        '
        Me.ButtonItemSQL.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.ButtonItemSQL.Cursor = System.Windows.Forms.Cursors.Hand
        Me.ButtonItemSQL.HotFontUnderline = True
        Me.ButtonItemSQL.HotForeColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(142, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ButtonItemSQL.HotTrackingStyle = DevComponents.DotNetBar.eHotTrackingStyle.Image
        Me.ButtonItemSQL.ImagePaddingHorizontal = 20
        Me.ButtonItemSQL.ImagePaddingVertical = 20
        Me.ButtonItemSQL.Name = "ButtonItemSQL"
        Me.ButtonItemSQL.Tag = "SQL.xml"
        Me.ButtonItemSQL.Text = "SQL Server"
        '
        'ButtonItemSharePoint
        '
        Me.ButtonItemSharePoint.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.ButtonItemSharePoint.Cursor = System.Windows.Forms.Cursors.Hand
        Me.ButtonItemSharePoint.HotFontUnderline = True
        Me.ButtonItemSharePoint.HotForeColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(142, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ButtonItemSharePoint.HotTrackingStyle = DevComponents.DotNetBar.eHotTrackingStyle.Image
        Me.ButtonItemSharePoint.ImagePaddingHorizontal = 20
        Me.ButtonItemSharePoint.ImagePaddingVertical = 20
        Me.ButtonItemSharePoint.Name = "ButtonItemSharePoint"
        Me.ButtonItemSharePoint.Tag = "SharePoint.xml"
        Me.ButtonItemSharePoint.Text = "SharePoint"
        '
        'ButtonItemServerBackup
        '
        Me.ButtonItemServerBackup.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.ButtonItemServerBackup.Cursor = System.Windows.Forms.Cursors.Hand
        Me.ButtonItemServerBackup.HotFontUnderline = True
        Me.ButtonItemServerBackup.HotForeColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(142, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ButtonItemServerBackup.HotTrackingStyle = DevComponents.DotNetBar.eHotTrackingStyle.Image
        Me.ButtonItemServerBackup.ImagePaddingHorizontal = 20
        Me.ButtonItemServerBackup.ImagePaddingVertical = 20
        Me.ButtonItemServerBackup.Name = "ButtonItemServerBackup"
        Me.ButtonItemServerBackup.Tag = "ServerBackup.xml"
        Me.ButtonItemServerBackup.Text = "Server Backup"
        '
        'UserControlMelretroList
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Transparent
        Me.Controls.Add(Me.PanelExFeature)
        Me.Controls.Add(Me.BarGroup)
        Me.Name = "UserControlMelretroList"
        Me.Size = New System.Drawing.Size(612, 431)
        CType(Me.BarGroup, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PanelExFeature As DevComponents.DotNetBar.PanelEx
    Friend WithEvents BarGroup As DevComponents.DotNetBar.Bar
    Friend WithEvents ButtonItemSQL As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ButtonItemSharePoint As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ButtonItemServerBackup As DevComponents.DotNetBar.ButtonItem

End Class
