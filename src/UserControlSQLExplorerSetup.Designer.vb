<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UserControlSQLExplorerSetup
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
        Me.GroupPanel1 = New DevComponents.DotNetBar.Controls.GroupPanel()
        Me.PropertyGridNode = New PSP.ReadOnlyPropertyGrid()
        Me.ButtonNodeMoveUp = New DevComponents.DotNetBar.ButtonX()
        Me.ButtonConfigurationWizard = New DevComponents.DotNetBar.ButtonX()
        Me.ButtonNodeMoveDown = New DevComponents.DotNetBar.ButtonX()
        Me.ButtonNodeDelete = New DevComponents.DotNetBar.ButtonX()
        Me.ButtonAddGroup = New DevComponents.DotNetBar.ButtonX()
        Me.AdvTreeSetting = New DevComponents.AdvTree.AdvTree()
        Me.ElementStyle1 = New DevComponents.DotNetBar.ElementStyle()
        Me.ButtonAddServer = New DevComponents.DotNetBar.ButtonX()
        Me.GroupPanel1.SuspendLayout()
        CType(Me.AdvTreeSetting, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupPanel1
        '
        Me.GroupPanel1.CanvasColor = System.Drawing.SystemColors.Control
        Me.GroupPanel1.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.GroupPanel1.Controls.Add(Me.PropertyGridNode)
        Me.GroupPanel1.Controls.Add(Me.ButtonNodeMoveUp)
        Me.GroupPanel1.Controls.Add(Me.ButtonConfigurationWizard)
        Me.GroupPanel1.Controls.Add(Me.ButtonNodeMoveDown)
        Me.GroupPanel1.Controls.Add(Me.ButtonNodeDelete)
        Me.GroupPanel1.Controls.Add(Me.ButtonAddGroup)
        Me.GroupPanel1.Controls.Add(Me.AdvTreeSetting)
        Me.GroupPanel1.Controls.Add(Me.ButtonAddServer)
        Me.GroupPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupPanel1.Location = New System.Drawing.Point(0, 0)
        Me.GroupPanel1.Name = "GroupPanel1"
        Me.GroupPanel1.Size = New System.Drawing.Size(674, 405)
        '
        '
        '
        Me.GroupPanel1.Style.BackColor2SchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground2
        Me.GroupPanel1.Style.BackColorGradientAngle = 90
        Me.GroupPanel1.Style.BackColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        Me.GroupPanel1.Style.BorderBottom = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.GroupPanel1.Style.BorderBottomWidth = 1
        Me.GroupPanel1.Style.BorderColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.GroupPanel1.Style.BorderLeft = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.GroupPanel1.Style.BorderLeftWidth = 1
        Me.GroupPanel1.Style.BorderRight = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.GroupPanel1.Style.BorderRightWidth = 1
        Me.GroupPanel1.Style.BorderTop = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.GroupPanel1.Style.BorderTopWidth = 1
        Me.GroupPanel1.Style.CornerDiameter = 4
        Me.GroupPanel1.Style.CornerType = DevComponents.DotNetBar.eCornerType.Rounded
        Me.GroupPanel1.Style.TextColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.GroupPanel1.Style.TextLineAlignment = DevComponents.DotNetBar.eStyleTextAlignment.Near
        '
        '
        '
        Me.GroupPanel1.StyleMouseDown.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        '
        '
        Me.GroupPanel1.StyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.GroupPanel1.TabIndex = 49
        Me.GroupPanel1.Text = "Server"
        '
        'PropertyGridNode
        '
        Me.PropertyGridNode.Location = New System.Drawing.Point(354, 3)
        Me.PropertyGridNode.Name = "PropertyGridNode"
        Me.PropertyGridNode.ReadOnly = True
        Me.PropertyGridNode.Size = New System.Drawing.Size(309, 346)
        Me.PropertyGridNode.TabIndex = 9
        '
        'ButtonNodeMoveUp
        '
        Me.ButtonNodeMoveUp.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonNodeMoveUp.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueWithBackground
        Me.ButtonNodeMoveUp.Image = My.Resources.Resources.arrow_up_blue
        Me.ButtonNodeMoveUp.Location = New System.Drawing.Point(318, 3)
        Me.ButtonNodeMoveUp.Name = "ButtonNodeMoveUp"
        Me.ButtonNodeMoveUp.Size = New System.Drawing.Size(30, 23)
        Me.ButtonNodeMoveUp.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.ButtonNodeMoveUp.TabIndex = 4
        '
        'ButtonConfigurationWizard
        '
        Me.ButtonConfigurationWizard.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonConfigurationWizard.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueWithBackground
        Me.ButtonConfigurationWizard.Location = New System.Drawing.Point(507, 355)
        Me.ButtonConfigurationWizard.Name = "ButtonConfigurationWizard"
        Me.ButtonConfigurationWizard.Size = New System.Drawing.Size(156, 23)
        Me.ButtonConfigurationWizard.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.ButtonConfigurationWizard.TabIndex = 7
        Me.ButtonConfigurationWizard.Text = "Configuration"
        '
        'ButtonNodeMoveDown
        '
        Me.ButtonNodeMoveDown.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonNodeMoveDown.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueWithBackground
        Me.ButtonNodeMoveDown.Image = My.Resources.Resources.arrow_down_blue
        Me.ButtonNodeMoveDown.Location = New System.Drawing.Point(318, 37)
        Me.ButtonNodeMoveDown.Name = "ButtonNodeMoveDown"
        Me.ButtonNodeMoveDown.Size = New System.Drawing.Size(30, 23)
        Me.ButtonNodeMoveDown.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.ButtonNodeMoveDown.TabIndex = 5
        '
        'ButtonNodeDelete
        '
        Me.ButtonNodeDelete.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonNodeDelete.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueWithBackground
        Me.ButtonNodeDelete.Image = My.Resources.Resources.delete
        Me.ButtonNodeDelete.Location = New System.Drawing.Point(318, 71)
        Me.ButtonNodeDelete.Name = "ButtonNodeDelete"
        Me.ButtonNodeDelete.Size = New System.Drawing.Size(30, 23)
        Me.ButtonNodeDelete.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.ButtonNodeDelete.TabIndex = 6
        '
        'ButtonAddGroup
        '
        Me.ButtonAddGroup.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonAddGroup.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueWithBackground
        Me.ButtonAddGroup.Location = New System.Drawing.Point(112, 355)
        Me.ButtonAddGroup.Name = "ButtonAddGroup"
        Me.ButtonAddGroup.Size = New System.Drawing.Size(97, 23)
        Me.ButtonAddGroup.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.ButtonAddGroup.TabIndex = 2
        Me.ButtonAddGroup.Text = "Add Group"
        '
        'AdvTreeSetting
        '
        Me.AdvTreeSetting.AccessibleRole = System.Windows.Forms.AccessibleRole.Outline
        Me.AdvTreeSetting.AllowDrop = True
        Me.AdvTreeSetting.AllowUserToResizeColumns = False
        Me.AdvTreeSetting.BackColor = System.Drawing.SystemColors.Window
        '
        '
        '
        Me.AdvTreeSetting.BackgroundStyle.Class = "TreeBorderKey"
        Me.AdvTreeSetting.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.AdvTreeSetting.ColumnsVisible = False
        Me.AdvTreeSetting.ExpandButtonType = DevComponents.AdvTree.eExpandButtonType.Triangle
        Me.AdvTreeSetting.GridColumnLines = False
        Me.AdvTreeSetting.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.AdvTreeSetting.Location = New System.Drawing.Point(3, 3)
        Me.AdvTreeSetting.Name = "AdvTreeSetting"
        Me.AdvTreeSetting.NodeStyle = Me.ElementStyle1
        Me.AdvTreeSetting.PathSeparator = ";"
        Me.AdvTreeSetting.Size = New System.Drawing.Size(309, 346)
        Me.AdvTreeSetting.Styles.Add(Me.ElementStyle1)
        Me.AdvTreeSetting.TabIndex = 1
        Me.AdvTreeSetting.Text = "AdvTree1"
        '
        'ElementStyle1
        '
        Me.ElementStyle1.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ElementStyle1.Name = "ElementStyle1"
        Me.ElementStyle1.TextColor = System.Drawing.SystemColors.ControlText
        '
        'ButtonAddServer
        '
        Me.ButtonAddServer.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonAddServer.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueWithBackground
        Me.ButtonAddServer.Location = New System.Drawing.Point(215, 355)
        Me.ButtonAddServer.Name = "ButtonAddServer"
        Me.ButtonAddServer.Size = New System.Drawing.Size(97, 23)
        Me.ButtonAddServer.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.ButtonAddServer.TabIndex = 3
        Me.ButtonAddServer.Text = "Add Server "
        '
        'UserControlSQLExplorerSetup
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.GroupPanel1)
        Me.Name = "UserControlSQLExplorerSetup"
        Me.Size = New System.Drawing.Size(674, 405)
        Me.GroupPanel1.ResumeLayout(False)
        CType(Me.AdvTreeSetting, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupPanel1 As DevComponents.DotNetBar.Controls.GroupPanel
    Friend WithEvents ButtonAddGroup As DevComponents.DotNetBar.ButtonX
    Friend WithEvents ButtonConfigurationWizard As DevComponents.DotNetBar.ButtonX
    Friend WithEvents ButtonAddServer As DevComponents.DotNetBar.ButtonX
    Friend WithEvents PropertyGridNode As ReadOnlyPropertyGrid
    Friend WithEvents ButtonNodeDelete As DevComponents.DotNetBar.ButtonX
    Friend WithEvents ButtonNodeMoveDown As DevComponents.DotNetBar.ButtonX
    Friend WithEvents ButtonNodeMoveUp As DevComponents.DotNetBar.ButtonX
    Friend WithEvents AdvTreeSetting As DevComponents.AdvTree.AdvTree
    Friend WithEvents ElementStyle1 As DevComponents.DotNetBar.ElementStyle

End Class
