<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UserControlHelpList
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
        Me.PanelExFeature = New DevComponents.DotNetBar.PanelEx()
        Me.BarGroup = New DevComponents.DotNetBar.Bar()
        Me.ButtonItemWelcome = New DevComponents.DotNetBar.ButtonItem()
        Me.ButtonItemLearn = New DevComponents.DotNetBar.ButtonItem()
        CType(Me.BarGroup, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PanelExFeature
        '
        Me.PanelExFeature.AutoScroll = True
        Me.PanelExFeature.CanvasColor = System.Drawing.SystemColors.Control
        Me.PanelExFeature.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.PanelExFeature.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelExFeature.Location = New System.Drawing.Point(0, 38)
        Me.PanelExFeature.Name = "PanelExFeature"
        Me.PanelExFeature.Size = New System.Drawing.Size(612, 393)
        Me.PanelExFeature.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.PanelExFeature.Style.BackColor1.Color = System.Drawing.Color.Transparent
        Me.PanelExFeature.Style.BackColor2.Color = System.Drawing.Color.Transparent
        Me.PanelExFeature.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.BarDockedBorder
        Me.PanelExFeature.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.ItemText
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
        Me.BarGroup.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ButtonItemWelcome, Me.ButtonItemLearn})
        Me.BarGroup.ItemSpacing = 9
        Me.BarGroup.Location = New System.Drawing.Point(0, 0)
        Me.BarGroup.Name = "BarGroup"
        Me.BarGroup.PaddingBottom = 0
        Me.BarGroup.PaddingLeft = 5
        Me.BarGroup.PaddingRight = 0
        Me.BarGroup.PaddingTop = 0
        Me.BarGroup.Size = New System.Drawing.Size(612, 38)
        Me.BarGroup.Stretch = True
        Me.BarGroup.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.BarGroup.TabIndex = 0
        Me.BarGroup.TabStop = False
        '
        'ButtonItemWelcome
        '
        Me.ButtonItemWelcome.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.TextOnlyAlways
        Me.ButtonItemWelcome.Cursor = System.Windows.Forms.Cursors.Hand
        Me.ButtonItemWelcome.HotFontUnderline = True
        Me.ButtonItemWelcome.HotForeColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(142, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ButtonItemWelcome.HotTrackingStyle = DevComponents.DotNetBar.eHotTrackingStyle.Image
        Me.ButtonItemWelcome.ImagePaddingHorizontal = 20
        Me.ButtonItemWelcome.ImagePaddingVertical = 20
        Me.ButtonItemWelcome.Name = "ButtonItemWelcome"
        Me.ButtonItemWelcome.Tag = "Welcome.xml"
        Me.ButtonItemWelcome.Text = "Welcome"
        '
        'ButtonItemLearn
        '
        Me.ButtonItemLearn.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.TextOnlyAlways
        Me.ButtonItemLearn.Cursor = System.Windows.Forms.Cursors.Hand
        Me.ButtonItemLearn.HotFontUnderline = True
        Me.ButtonItemLearn.HotForeColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(142, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ButtonItemLearn.HotTrackingStyle = DevComponents.DotNetBar.eHotTrackingStyle.Image
        Me.ButtonItemLearn.ImagePaddingHorizontal = 20
        Me.ButtonItemLearn.ImagePaddingVertical = 20
        Me.ButtonItemLearn.Name = "ButtonItemLearn"
        Me.ButtonItemLearn.Tag = "Learn.xml"
        Me.ButtonItemLearn.Text = "Learn"
        '
        'UserControlHelpList
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Transparent
        Me.Controls.Add(Me.PanelExFeature)
        Me.Controls.Add(Me.BarGroup)
        Me.Name = "UserControlHelpList"
        Me.Size = New System.Drawing.Size(612, 431)
        CType(Me.BarGroup, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PanelExFeature As DevComponents.DotNetBar.PanelEx
    Friend WithEvents BarGroup As DevComponents.DotNetBar.Bar
    Friend WithEvents ButtonItemWelcome As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ButtonItemLearn As DevComponents.DotNetBar.ButtonItem

End Class
