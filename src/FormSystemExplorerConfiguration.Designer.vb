<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormSystemExplorerConfiguration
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormSystemExplorerConfiguration))
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
        Me.AdvTreeSetting = New DevComponents.AdvTree.AdvTree()
        Me.ElementStyle1 = New DevComponents.DotNetBar.ElementStyle()
        Me.txtName = New System.Windows.Forms.TextBox()
        Me.txtAuthor = New System.Windows.Forms.TextBox()
        Me.TextBoxDropDownStartupScript = New DevComponents.DotNetBar.Controls.TextBoxDropDown()
        Me.TextBoxDropDownDescription = New DevComponents.DotNetBar.Controls.TextBoxDropDown()
        Me.GroupPanel1 = New DevComponents.DotNetBar.Controls.GroupPanel()
        Me.ButtonProcessWizard = New DevComponents.DotNetBar.ButtonX()
        Me.ButtonAddChild = New DevComponents.DotNetBar.ButtonX()
        Me.PropertyGridNode = New ReadOnlyPropertyGrid()
        Me.ButtonAddRoot = New DevComponents.DotNetBar.ButtonX()
        Me.ButtonNodeDelete = New DevComponents.DotNetBar.ButtonX()
        Me.ButtonNodeMoveDown = New DevComponents.DotNetBar.ButtonX()
        Me.ButtonNodeMoveUp = New DevComponents.DotNetBar.ButtonX()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.ButtonCancel = New DevComponents.DotNetBar.ButtonX()
        Me.ButtonOK = New DevComponents.DotNetBar.ButtonX()
        Me.LabelX1 = New DevComponents.DotNetBar.LabelX()
        Me.LabelX2 = New DevComponents.DotNetBar.LabelX()
        Me.LabelX3 = New DevComponents.DotNetBar.LabelX()
        Me.LabelX4 = New DevComponents.DotNetBar.LabelX()
        CType(Me.AdvTreeSetting, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupPanel1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'AdvTreeSetting
        '
        Me.AdvTreeSetting.AccessibleRole = System.Windows.Forms.AccessibleRole.Outline
        Me.AdvTreeSetting.AllowDrop = True
        Me.AdvTreeSetting.AllowUserToResizeColumns = False
        Me.AdvTreeSetting.BackColor = System.Drawing.SystemColors.Window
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
        Me.AdvTreeSetting.TabIndex = 6
        Me.AdvTreeSetting.Text = "AdvTree1"
        '
        'ElementStyle1
        '
        Me.ElementStyle1.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ElementStyle1.Name = "ElementStyle1"
        Me.ElementStyle1.TextColor = System.Drawing.SystemColors.ControlText
        '
        'txtName
        '
        Me.txtName.Location = New System.Drawing.Point(93, 6)
        Me.txtName.Name = "txtName"
        Me.txtName.Size = New System.Drawing.Size(234, 20)
        Me.txtName.TabIndex = 2
        '
        'txtAuthor
        '
        Me.txtAuthor.Location = New System.Drawing.Point(93, 32)
        Me.txtAuthor.Name = "txtAuthor"
        Me.txtAuthor.Size = New System.Drawing.Size(234, 20)
        Me.txtAuthor.TabIndex = 3
        '
        'TextBoxDropDownStartupScript
        '
        Me.TextBoxDropDownStartupScript.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.None
        Me.TextBoxDropDownStartupScript.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.None
        '
        '
        '
        Me.TextBoxDropDownStartupScript.BackgroundStyle.Class = "TextBoxBorder"
        Me.TextBoxDropDownStartupScript.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.TextBoxDropDownStartupScript.ButtonDropDown.Visible = True
        Me.TextBoxDropDownStartupScript.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.TextBoxDropDownStartupScript.Location = New System.Drawing.Point(419, 32)
        Me.TextBoxDropDownStartupScript.Name = "TextBoxDropDownStartupScript"
        Me.TextBoxDropDownStartupScript.ReadOnly = True
        Me.TextBoxDropDownStartupScript.Size = New System.Drawing.Size(299, 20)
        Me.TextBoxDropDownStartupScript.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.TextBoxDropDownStartupScript.TabIndex = 5
        Me.TextBoxDropDownStartupScript.Text = ""
        Me.TextBoxDropDownStartupScript.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
        '
        'TextBoxDropDownDescription
        '
        Me.TextBoxDropDownDescription.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.None
        Me.TextBoxDropDownDescription.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.None
        '
        '
        '
        Me.TextBoxDropDownDescription.BackgroundStyle.Class = "TextBoxBorder"
        Me.TextBoxDropDownDescription.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.TextBoxDropDownDescription.ButtonDropDown.Visible = True
        Me.TextBoxDropDownDescription.CharacterCasing = System.Windows.Forms.CharacterCasing.Normal
        Me.TextBoxDropDownDescription.Location = New System.Drawing.Point(419, 7)
        Me.TextBoxDropDownDescription.Name = "TextBoxDropDownDescription"
        Me.TextBoxDropDownDescription.ReadOnly = True
        Me.TextBoxDropDownDescription.Size = New System.Drawing.Size(299, 20)
        Me.TextBoxDropDownDescription.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.TextBoxDropDownDescription.TabIndex = 4
        Me.TextBoxDropDownDescription.Text = ""
        Me.TextBoxDropDownDescription.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
        '
        'GroupPanel1
        '
        Me.GroupPanel1.CanvasColor = System.Drawing.SystemColors.Control
        Me.GroupPanel1.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.GroupPanel1.Controls.Add(Me.ButtonProcessWizard)
        Me.GroupPanel1.Controls.Add(Me.ButtonAddChild)
        Me.GroupPanel1.Controls.Add(Me.PropertyGridNode)
        Me.GroupPanel1.Controls.Add(Me.ButtonAddRoot)
        Me.GroupPanel1.Controls.Add(Me.ButtonNodeDelete)
        Me.GroupPanel1.Controls.Add(Me.ButtonNodeMoveDown)
        Me.GroupPanel1.Controls.Add(Me.ButtonNodeMoveUp)
        Me.GroupPanel1.Controls.Add(Me.AdvTreeSetting)
        Me.GroupPanel1.Location = New System.Drawing.Point(12, 58)
        Me.GroupPanel1.Name = "GroupPanel1"
        Me.GroupPanel1.Size = New System.Drawing.Size(706, 406)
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
        Me.GroupPanel1.TabIndex = 48
        Me.GroupPanel1.Text = "Tree Layout"
        '
        'ButtonProcessWizard
        '
        Me.ButtonProcessWizard.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonProcessWizard.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.ButtonProcessWizard.Location = New System.Drawing.Point(541, 356)
        Me.ButtonProcessWizard.Name = "ButtonProcessWizard"
        Me.ButtonProcessWizard.Size = New System.Drawing.Size(156, 23)
        Me.ButtonProcessWizard.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.ButtonProcessWizard.TabIndex = 10
        Me.ButtonProcessWizard.Text = "Folder Configuration Wizard"
        '
        'ButtonAddChild
        '
        Me.ButtonAddChild.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonAddChild.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.ButtonAddChild.Location = New System.Drawing.Point(215, 355)
        Me.ButtonAddChild.Name = "ButtonAddChild"
        Me.ButtonAddChild.Size = New System.Drawing.Size(97, 23)
        Me.ButtonAddChild.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.ButtonAddChild.TabIndex = 8
        Me.ButtonAddChild.Text = "Add Child Folder"
        '
        'PropertyGridNode
        '
        Me.PropertyGridNode.Location = New System.Drawing.Point(357, 3)
        Me.PropertyGridNode.Name = "PropertyGridNode"
        Me.PropertyGridNode.ReadOnly = False
        Me.PropertyGridNode.Size = New System.Drawing.Size(340, 346)
        Me.PropertyGridNode.TabIndex = 9
        '
        'ButtonAddRoot
        '
        Me.ButtonAddRoot.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonAddRoot.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.ButtonAddRoot.Location = New System.Drawing.Point(112, 355)
        Me.ButtonAddRoot.Name = "ButtonAddRoot"
        Me.ButtonAddRoot.Size = New System.Drawing.Size(97, 23)
        Me.ButtonAddRoot.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.ButtonAddRoot.TabIndex = 7
        Me.ButtonAddRoot.Text = "Add Root Folder"
        '
        'ButtonNodeDelete
        '
        Me.ButtonNodeDelete.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonNodeDelete.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.ButtonNodeDelete.Image = My.Resources.Resources.delete
        Me.ButtonNodeDelete.Location = New System.Drawing.Point(321, 72)
        Me.ButtonNodeDelete.Name = "ButtonNodeDelete"
        Me.ButtonNodeDelete.Size = New System.Drawing.Size(30, 23)
        Me.ButtonNodeDelete.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.ButtonNodeDelete.TabIndex = 33
        '
        'ButtonNodeMoveDown
        '
        Me.ButtonNodeMoveDown.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonNodeMoveDown.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.ButtonNodeMoveDown.Image = My.Resources.Resources.arrow_down_blue
        Me.ButtonNodeMoveDown.Location = New System.Drawing.Point(321, 38)
        Me.ButtonNodeMoveDown.Name = "ButtonNodeMoveDown"
        Me.ButtonNodeMoveDown.Size = New System.Drawing.Size(30, 23)
        Me.ButtonNodeMoveDown.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.ButtonNodeMoveDown.TabIndex = 32
        '
        'ButtonNodeMoveUp
        '
        Me.ButtonNodeMoveUp.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonNodeMoveUp.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.ButtonNodeMoveUp.Image = My.Resources.Resources.arrow_up_blue
        Me.ButtonNodeMoveUp.Location = New System.Drawing.Point(321, 4)
        Me.ButtonNodeMoveUp.Name = "ButtonNodeMoveUp"
        Me.ButtonNodeMoveUp.Size = New System.Drawing.Size(30, 23)
        Me.ButtonNodeMoveUp.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.ButtonNodeMoveUp.TabIndex = 31
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.ButtonCancel)
        Me.Panel1.Controls.Add(Me.ButtonOK)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 472)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(727, 46)
        Me.Panel1.TabIndex = 49
        '
        'ButtonCancel
        '
        Me.ButtonCancel.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonCancel.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonCancel.Location = New System.Drawing.Point(640, 11)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Size = New System.Drawing.Size(75, 23)
        Me.ButtonCancel.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.ButtonCancel.TabIndex = 1
        Me.ButtonCancel.Text = "Cancel"
        '
        'ButtonOK
        '
        Me.ButtonOK.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonOK.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.ButtonOK.Location = New System.Drawing.Point(559, 11)
        Me.ButtonOK.Name = "ButtonOK"
        Me.ButtonOK.Size = New System.Drawing.Size(75, 23)
        Me.ButtonOK.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.ButtonOK.TabIndex = 0
        Me.ButtonOK.Text = "OK"
        '
        'LabelX1
        '
        '
        '
        '
        Me.LabelX1.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LabelX1.Location = New System.Drawing.Point(12, 4)
        Me.LabelX1.Name = "LabelX1"
        Me.LabelX1.Size = New System.Drawing.Size(75, 23)
        Me.LabelX1.TabIndex = 50
        Me.LabelX1.Text = "Plugin name:"
        Me.LabelX1.TextAlignment = System.Drawing.StringAlignment.Far
        '
        'LabelX2
        '
        '
        '
        '
        Me.LabelX2.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LabelX2.Location = New System.Drawing.Point(25, 30)
        Me.LabelX2.Name = "LabelX2"
        Me.LabelX2.Size = New System.Drawing.Size(62, 23)
        Me.LabelX2.TabIndex = 51
        Me.LabelX2.Text = "Author:"
        Me.LabelX2.TextAlignment = System.Drawing.StringAlignment.Far
        '
        'LabelX3
        '
        '
        '
        '
        Me.LabelX3.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LabelX3.Location = New System.Drawing.Point(338, 4)
        Me.LabelX3.Name = "LabelX3"
        Me.LabelX3.Size = New System.Drawing.Size(75, 23)
        Me.LabelX3.TabIndex = 52
        Me.LabelX3.Text = "Description:"
        Me.LabelX3.TextAlignment = System.Drawing.StringAlignment.Far
        '
        'LabelX4
        '
        '
        '
        '
        Me.LabelX4.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LabelX4.Location = New System.Drawing.Point(338, 29)
        Me.LabelX4.Name = "LabelX4"
        Me.LabelX4.Size = New System.Drawing.Size(75, 23)
        Me.LabelX4.TabIndex = 53
        Me.LabelX4.Text = "Startup script:"
        Me.LabelX4.TextAlignment = System.Drawing.StringAlignment.Far
        '
        'FormSystemExplorerConfiguration
        '
        Me.AcceptButton = Me.ButtonOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.ButtonCancel
        Me.ClientSize = New System.Drawing.Size(727, 518)
        Me.Controls.Add(Me.LabelX4)
        Me.Controls.Add(Me.LabelX3)
        Me.Controls.Add(Me.LabelX2)
        Me.Controls.Add(Me.LabelX1)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.GroupPanel1)
        Me.Controls.Add(Me.TextBoxDropDownDescription)
        Me.Controls.Add(Me.TextBoxDropDownStartupScript)
        Me.Controls.Add(Me.txtAuthor)
        Me.Controls.Add(Me.txtName)
        Me.DoubleBuffered = True
        Me.EnableGlass = False
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormSystemExplorerConfiguration"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "System Explorer Plugin Configuration"
        CType(Me.AdvTreeSetting, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupPanel1.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents PropertyGridNode As ReadOnlyPropertyGrid
    Friend WithEvents txtName As System.Windows.Forms.TextBox
    Friend WithEvents txtAuthor As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxDropDownStartupScript As DevComponents.DotNetBar.Controls.TextBoxDropDown
    Friend WithEvents TextBoxDropDownDescription As DevComponents.DotNetBar.Controls.TextBoxDropDown
    Friend WithEvents AdvTreeSetting As DevComponents.AdvTree.AdvTree
    Friend WithEvents ElementStyle1 As DevComponents.DotNetBar.ElementStyle
    Friend WithEvents GroupPanel1 As DevComponents.DotNetBar.Controls.GroupPanel
    Friend WithEvents ButtonProcessWizard As DevComponents.DotNetBar.ButtonX
    Friend WithEvents ButtonAddChild As DevComponents.DotNetBar.ButtonX
    Friend WithEvents ButtonAddRoot As DevComponents.DotNetBar.ButtonX
    Friend WithEvents ButtonNodeDelete As DevComponents.DotNetBar.ButtonX
    Friend WithEvents ButtonNodeMoveDown As DevComponents.DotNetBar.ButtonX
    Friend WithEvents ButtonNodeMoveUp As DevComponents.DotNetBar.ButtonX
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents ButtonCancel As DevComponents.DotNetBar.ButtonX
    Friend WithEvents ButtonOK As DevComponents.DotNetBar.ButtonX
    Friend WithEvents LabelX1 As DevComponents.DotNetBar.LabelX
    Friend WithEvents LabelX2 As DevComponents.DotNetBar.LabelX
    Friend WithEvents LabelX3 As DevComponents.DotNetBar.LabelX
    Friend WithEvents LabelX4 As DevComponents.DotNetBar.LabelX
End Class
