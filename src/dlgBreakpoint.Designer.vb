<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgBreakpoint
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
        Me.TextBoxXScript = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.TextBoxXCommand = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.TextBoxXVariable = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.ComboBoxExAccessMode = New DevComponents.DotNetBar.Controls.ComboBoxEx()
        Me.EmptyMode = New DevComponents.Editors.ComboItem()
        Me.WriteMode = New DevComponents.Editors.ComboItem()
        Me.ReadMode = New DevComponents.Editors.ComboItem()
        Me.ReadWriteMode = New DevComponents.Editors.ComboItem()
        Me.TextBoxXLine = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.TextBoxXColumn = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.TextBoxXAction = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.OK_Button = New DevComponents.DotNetBar.ButtonX()
        Me.Button2 = New DevComponents.DotNetBar.ButtonX()
        Me.LabelX1 = New DevComponents.DotNetBar.LabelX()
        Me.LabelX2 = New DevComponents.DotNetBar.LabelX()
        Me.LabelX3 = New DevComponents.DotNetBar.LabelX()
        Me.LabelX4 = New DevComponents.DotNetBar.LabelX()
        Me.LabelX5 = New DevComponents.DotNetBar.LabelX()
        Me.LabelX6 = New DevComponents.DotNetBar.LabelX()
        Me.LabelX7 = New DevComponents.DotNetBar.LabelX()
        Me.ItemPanel1 = New DevComponents.DotNetBar.ItemPanel()
        Me.LabelItem1 = New DevComponents.DotNetBar.LabelItem()
        Me.ButtonItemLine = New DevComponents.DotNetBar.ButtonItem()
        Me.ButtonItemCommand = New DevComponents.DotNetBar.ButtonItem()
        Me.ButtonItemVariable = New DevComponents.DotNetBar.ButtonItem()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'TextBoxXScript
        '
        Me.TextBoxXScript.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        '
        '
        '
        Me.TextBoxXScript.Border.Class = "TextBoxBorder"
        Me.TextBoxXScript.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.TextBoxXScript.Location = New System.Drawing.Point(146, 12)
        Me.TextBoxXScript.Name = "TextBoxXScript"
        Me.TextBoxXScript.Size = New System.Drawing.Size(549, 20)
        Me.TextBoxXScript.TabIndex = 3
        Me.TextBoxXScript.WatermarkText = "<Enter a one ore more scripts sperated by commas>"
        '
        'TextBoxXCommand
        '
        Me.TextBoxXCommand.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        '
        '
        '
        Me.TextBoxXCommand.Border.Class = "TextBoxBorder"
        Me.TextBoxXCommand.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.TextBoxXCommand.Enabled = False
        Me.TextBoxXCommand.Location = New System.Drawing.Point(146, 41)
        Me.TextBoxXCommand.Name = "TextBoxXCommand"
        Me.TextBoxXCommand.Size = New System.Drawing.Size(549, 20)
        Me.TextBoxXCommand.TabIndex = 4
        Me.TextBoxXCommand.WatermarkText = "<Enter one or commands separated by commas>"
        '
        'TextBoxXVariable
        '
        Me.TextBoxXVariable.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        '
        '
        '
        Me.TextBoxXVariable.Border.Class = "TextBoxBorder"
        Me.TextBoxXVariable.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.TextBoxXVariable.Enabled = False
        Me.TextBoxXVariable.Location = New System.Drawing.Point(146, 70)
        Me.TextBoxXVariable.Name = "TextBoxXVariable"
        Me.TextBoxXVariable.Size = New System.Drawing.Size(302, 20)
        Me.TextBoxXVariable.TabIndex = 5
        Me.TextBoxXVariable.WatermarkText = "<Enter one or more variables separated by commas>"
        '
        'ComboBoxExAccessMode
        '
        Me.ComboBoxExAccessMode.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ComboBoxExAccessMode.DisplayMember = "Text"
        Me.ComboBoxExAccessMode.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.ComboBoxExAccessMode.Enabled = False
        Me.ComboBoxExAccessMode.FormattingEnabled = True
        Me.ComboBoxExAccessMode.ItemHeight = 14
        Me.ComboBoxExAccessMode.Items.AddRange(New Object() {Me.EmptyMode, Me.WriteMode, Me.ReadMode, Me.ReadWriteMode})
        Me.ComboBoxExAccessMode.Location = New System.Drawing.Point(530, 70)
        Me.ComboBoxExAccessMode.Name = "ComboBoxExAccessMode"
        Me.ComboBoxExAccessMode.Size = New System.Drawing.Size(165, 20)
        Me.ComboBoxExAccessMode.Style = CType(8, DevComponents.DotNetBar.eDotNetBarStyle)
        Me.ComboBoxExAccessMode.TabIndex = 6
        '
        'WriteMode
        '
        Me.WriteMode.Text = "Write"
        '
        'ReadMode
        '
        Me.ReadMode.Text = "Read"
        '
        'ReadWriteMode
        '
        Me.ReadWriteMode.Text = "ReadWrite"
        '
        'TextBoxXLine
        '
        Me.TextBoxXLine.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        '
        '
        '
        Me.TextBoxXLine.Border.Class = "TextBoxBorder"
        Me.TextBoxXLine.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.TextBoxXLine.Location = New System.Drawing.Point(146, 99)
        Me.TextBoxXLine.Name = "TextBoxXLine"
        Me.TextBoxXLine.Size = New System.Drawing.Size(302, 20)
        Me.TextBoxXLine.TabIndex = 7
        Me.TextBoxXLine.WatermarkText = "<Enter one or more line numbers separated by commas>"
        '
        'TextBoxXColumn
        '
        Me.TextBoxXColumn.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        '
        '
        '
        Me.TextBoxXColumn.Border.Class = "TextBoxBorder"
        Me.TextBoxXColumn.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.TextBoxXColumn.Location = New System.Drawing.Point(530, 99)
        Me.TextBoxXColumn.Name = "TextBoxXColumn"
        Me.TextBoxXColumn.Size = New System.Drawing.Size(165, 20)
        Me.TextBoxXColumn.TabIndex = 8
        Me.TextBoxXColumn.WatermarkText = "<Enter a column number>"
        '
        'TextBoxXAction
        '
        Me.TextBoxXAction.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        '
        '
        '
        Me.TextBoxXAction.Border.Class = "TextBoxBorder"
        Me.TextBoxXAction.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.TextBoxXAction.Location = New System.Drawing.Point(146, 128)
        Me.TextBoxXAction.Multiline = True
        Me.TextBoxXAction.Name = "TextBoxXAction"
        Me.TextBoxXAction.Size = New System.Drawing.Size(549, 91)
        Me.TextBoxXAction.TabIndex = 9
        Me.TextBoxXAction.WatermarkText = "<Enter a script block with the enclosing braces>"
        '
        'OK_Button
        '
        Me.OK_Button.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.OK_Button.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OK_Button.ColorTable = CType(3, DevComponents.DotNetBar.eButtonColor)
        Me.OK_Button.Location = New System.Drawing.Point(461, 5)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(75, 23)
        Me.OK_Button.Style = CType(8, DevComponents.DotNetBar.eDotNetBarStyle)
        Me.OK_Button.TabIndex = 0
        Me.OK_Button.Text = "OK"
        '
        'Button2
        '
        Me.Button2.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.Button2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button2.ColorTable = CType(3, DevComponents.DotNetBar.eButtonColor)
        Me.Button2.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Button2.Location = New System.Drawing.Point(542, 5)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(75, 23)
        Me.Button2.Style = CType(8, DevComponents.DotNetBar.eDotNetBarStyle)
        Me.Button2.TabIndex = 1
        Me.Button2.Text = "Cancel"
        '
        'LabelX1
        '
        Me.LabelX1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        '
        '
        '
        Me.LabelX1.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LabelX1.Location = New System.Drawing.Point(84, 9)
        Me.LabelX1.Name = "LabelX1"
        Me.LabelX1.Size = New System.Drawing.Size(57, 23)
        Me.LabelX1.TabIndex = 56
        Me.LabelX1.Text = "Script:"
        '
        'LabelX2
        '
        '
        '
        '
        Me.LabelX2.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LabelX2.Location = New System.Drawing.Point(84, 38)
        Me.LabelX2.Name = "LabelX2"
        Me.LabelX2.Size = New System.Drawing.Size(56, 23)
        Me.LabelX2.TabIndex = 57
        Me.LabelX2.Text = "Command:"
        '
        'LabelX3
        '
        '
        '
        '
        Me.LabelX3.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LabelX3.Location = New System.Drawing.Point(84, 67)
        Me.LabelX3.Name = "LabelX3"
        Me.LabelX3.Size = New System.Drawing.Size(56, 23)
        Me.LabelX3.TabIndex = 58
        Me.LabelX3.Text = "Variable:"
        '
        'LabelX4
        '
        '
        '
        '
        Me.LabelX4.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LabelX4.Location = New System.Drawing.Point(84, 96)
        Me.LabelX4.Name = "LabelX4"
        Me.LabelX4.Size = New System.Drawing.Size(56, 23)
        Me.LabelX4.TabIndex = 59
        Me.LabelX4.Text = "Line:"
        '
        'LabelX5
        '
        '
        '
        '
        Me.LabelX5.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LabelX5.Location = New System.Drawing.Point(84, 125)
        Me.LabelX5.Name = "LabelX5"
        Me.LabelX5.Size = New System.Drawing.Size(56, 23)
        Me.LabelX5.TabIndex = 60
        Me.LabelX5.Text = "Action:"
        '
        'LabelX6
        '
        Me.LabelX6.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        '
        '
        '
        Me.LabelX6.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LabelX6.Location = New System.Drawing.Point(472, 67)
        Me.LabelX6.Name = "LabelX6"
        Me.LabelX6.Size = New System.Drawing.Size(49, 23)
        Me.LabelX6.TabIndex = 61
        Me.LabelX6.Text = "Access:"
        '
        'LabelX7
        '
        Me.LabelX7.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        '
        '
        '
        Me.LabelX7.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LabelX7.Location = New System.Drawing.Point(472, 96)
        Me.LabelX7.Name = "LabelX7"
        Me.LabelX7.Size = New System.Drawing.Size(49, 23)
        Me.LabelX7.TabIndex = 62
        Me.LabelX7.Text = "Column:"
        '
        'ItemPanel1
        '
        '
        '
        '
        Me.ItemPanel1.BackgroundStyle.BackColor2SchemePart = CType(52, DevComponents.DotNetBar.eColorSchemePart)
        Me.ItemPanel1.BackgroundStyle.BackColorGradientAngle = 90
        Me.ItemPanel1.BackgroundStyle.BackColorSchemePart = CType(51, DevComponents.DotNetBar.eColorSchemePart)
        Me.ItemPanel1.BackgroundStyle.BorderBottom = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ItemPanel1.BackgroundStyle.BorderBottomWidth = 1
        Me.ItemPanel1.BackgroundStyle.BorderColorSchemePart = CType(53, DevComponents.DotNetBar.eColorSchemePart)
        Me.ItemPanel1.BackgroundStyle.BorderLeft = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ItemPanel1.BackgroundStyle.BorderLeftWidth = 1
        Me.ItemPanel1.BackgroundStyle.BorderRight = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ItemPanel1.BackgroundStyle.BorderRightWidth = 1
        Me.ItemPanel1.BackgroundStyle.BorderTop = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ItemPanel1.BackgroundStyle.BorderTopWidth = 1
        Me.ItemPanel1.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ItemPanel1.ContainerControlProcessDialogKey = True
        Me.ItemPanel1.Dock = System.Windows.Forms.DockStyle.Left
        Me.ItemPanel1.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.LabelItem1, Me.ButtonItemLine, Me.ButtonItemCommand, Me.ButtonItemVariable})
        Me.ItemPanel1.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.ItemPanel1.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.ItemPanel1.Location = New System.Drawing.Point(0, 0)
        Me.ItemPanel1.Name = "ItemPanel1"
        Me.ItemPanel1.Size = New System.Drawing.Size(78, 276)
        Me.ItemPanel1.TabIndex = 2
        Me.ItemPanel1.Text = "ItemPanel1"
        '
        'LabelItem1
        '
        Me.LabelItem1.BackColor = System.Drawing.SystemColors.InactiveBorder
        Me.LabelItem1.BorderType = CType(7, DevComponents.DotNetBar.eBorderType)
        Me.LabelItem1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelItem1.Name = "LabelItem1"
        Me.LabelItem1.Text = "Type"
        Me.LabelItem1.TextAlignment = System.Drawing.StringAlignment.Center
        '
        'ButtonItemLine
        '
        Me.ButtonItemLine.AutoCheckOnClick = True
        Me.ButtonItemLine.Checked = True
        Me.ButtonItemLine.Name = "ButtonItemLine"
        Me.ButtonItemLine.Text = "Line"
        '
        'ButtonItemCommand
        '
        Me.ButtonItemCommand.AutoCheckOnClick = True
        Me.ButtonItemCommand.Name = "ButtonItemCommand"
        Me.ButtonItemCommand.Text = "Command"
        '
        'ButtonItemVariable
        '
        Me.ButtonItemVariable.AutoCheckOnClick = True
        Me.ButtonItemVariable.Name = "ButtonItemVariable"
        Me.ButtonItemVariable.Text = "Variable"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.Button2)
        Me.Panel1.Controls.Add(Me.OK_Button)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(78, 236)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(629, 40)
        Me.Panel1.TabIndex = 65
        '
        'dlgBreakpoint
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me.Button2
        Me.ClientSize = New System.Drawing.Size(707, 276)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.ItemPanel1)
        Me.Controls.Add(Me.LabelX7)
        Me.Controls.Add(Me.LabelX6)
        Me.Controls.Add(Me.LabelX5)
        Me.Controls.Add(Me.LabelX4)
        Me.Controls.Add(Me.LabelX3)
        Me.Controls.Add(Me.LabelX2)
        Me.Controls.Add(Me.LabelX1)
        Me.Controls.Add(Me.TextBoxXAction)
        Me.Controls.Add(Me.TextBoxXColumn)
        Me.Controls.Add(Me.TextBoxXLine)
        Me.Controls.Add(Me.ComboBoxExAccessMode)
        Me.Controls.Add(Me.TextBoxXVariable)
        Me.Controls.Add(Me.TextBoxXCommand)
        Me.Controls.Add(Me.TextBoxXScript)
        Me.DoubleBuffered = True
        Me.EnableGlass = False
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgBreakpoint"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Add Breakpoint"
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TextBoxXScript As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents TextBoxXCommand As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents TextBoxXVariable As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents ComboBoxExAccessMode As DevComponents.DotNetBar.Controls.ComboBoxEx
    Friend WithEvents TextBoxXLine As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents ReadMode As DevComponents.Editors.ComboItem
    Friend WithEvents ReadWriteMode As DevComponents.Editors.ComboItem
    Friend WithEvents WriteMode As DevComponents.Editors.ComboItem
    Friend WithEvents TextBoxXColumn As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents TextBoxXAction As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents EmptyMode As DevComponents.Editors.ComboItem
    Friend WithEvents OK_Button As DevComponents.DotNetBar.ButtonX
    Friend WithEvents Button2 As DevComponents.DotNetBar.ButtonX
    Friend WithEvents LabelX1 As DevComponents.DotNetBar.LabelX
    Friend WithEvents LabelX2 As DevComponents.DotNetBar.LabelX
    Friend WithEvents LabelX3 As DevComponents.DotNetBar.LabelX
    Friend WithEvents LabelX4 As DevComponents.DotNetBar.LabelX
    Friend WithEvents LabelX5 As DevComponents.DotNetBar.LabelX
    Friend WithEvents LabelX6 As DevComponents.DotNetBar.LabelX
    Friend WithEvents LabelX7 As DevComponents.DotNetBar.LabelX
    Friend WithEvents ItemPanel1 As DevComponents.DotNetBar.ItemPanel
    Friend WithEvents LabelItem1 As DevComponents.DotNetBar.LabelItem
    Friend WithEvents ButtonItemLine As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ButtonItemCommand As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ButtonItemVariable As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents Panel1 As System.Windows.Forms.Panel

End Class
