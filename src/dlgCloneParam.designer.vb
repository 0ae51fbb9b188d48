<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgCloneParam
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
    Friend WithEvents LabelX1 As DevComponents.DotNetBar.LabelX
    Friend WithEvents TextBoxXResult As DevComponents.DotNetBar.Controls.TextBoxX
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Friend WithEvents LabelX2 As DevComponents.DotNetBar.LabelX
    Friend WithEvents ComboBoxExType As DevComponents.DotNetBar.Controls.ComboBoxEx
    Friend WithEvents ComboItem1 As DevComponents.Editors.ComboItem
    Friend WithEvents ComboItem2 As DevComponents.Editors.ComboItem
    Friend WithEvents LabelX3 As DevComponents.DotNetBar.LabelX
    Friend WithEvents Clone_Button As DevComponents.DotNetBar.ButtonX
    Friend WithEvents ComboBoxExName As DevComponents.DotNetBar.Controls.ComboBoxEx
    Friend WithEvents ButtonXClose As DevComponents.DotNetBar.ButtonX
    Friend WithEvents LabelX4 As DevComponents.DotNetBar.LabelX
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgCloneParam))
        Me.LabelX1 = New DevComponents.DotNetBar.LabelX()
        Me.TextBoxXResult = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.LabelX2 = New DevComponents.DotNetBar.LabelX()
        Me.ComboBoxExType = New DevComponents.DotNetBar.Controls.ComboBoxEx()
        Me.ComboItem1 = New DevComponents.Editors.ComboItem()
        Me.ComboItem2 = New DevComponents.Editors.ComboItem()
        Me.LabelX3 = New DevComponents.DotNetBar.LabelX()
        Me.Clone_Button = New DevComponents.DotNetBar.ButtonX()
        Me.ComboBoxExName = New DevComponents.DotNetBar.Controls.ComboBoxEx()
        Me.LabelX4 = New DevComponents.DotNetBar.LabelX()
        Me.ButtonXClose = New DevComponents.DotNetBar.ButtonX()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'LabelX1
        '
        Me.LabelX1.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LabelX1.Location = New System.Drawing.Point(12, 140)
        Me.LabelX1.Name = "LabelX1"
        Me.LabelX1.Size = New System.Drawing.Size(70, 23)
        Me.LabelX1.TabIndex = 0
        Me.LabelX1.Text = "Parameters:"
        '
        'TextBoxXResult
        '
        Me.TextBoxXResult.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBoxXResult.Border.Class = "TextBoxBorder"
        Me.TextBoxXResult.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.TextBoxXResult.Location = New System.Drawing.Point(12, 169)
        Me.TextBoxXResult.Multiline = True
        Me.TextBoxXResult.Name = "TextBoxXResult"
        Me.TextBoxXResult.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.TextBoxXResult.Size = New System.Drawing.Size(439, 246)
        Me.TextBoxXResult.TabIndex = 4
        '
        'LabelX2
        '
        Me.LabelX2.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LabelX2.Location = New System.Drawing.Point(12, 85)
        Me.LabelX2.Name = "LabelX2"
        Me.LabelX2.Size = New System.Drawing.Size(42, 23)
        Me.LabelX2.TabIndex = 2
        Me.LabelX2.Text = "Type:"
        '
        'ComboBoxExType
        '
        Me.ComboBoxExType.DisplayMember = "Text"
        Me.ComboBoxExType.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.ComboBoxExType.FormattingEnabled = True
        Me.ComboBoxExType.ItemHeight = 14
        Me.ComboBoxExType.Items.AddRange(New Object() {Me.ComboItem1, Me.ComboItem2})
        Me.ComboBoxExType.Location = New System.Drawing.Point(60, 88)
        Me.ComboBoxExType.Name = "ComboBoxExType"
        Me.ComboBoxExType.Size = New System.Drawing.Size(121, 20)
        Me.ComboBoxExType.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.ComboBoxExType.TabIndex = 0
        '
        'ComboItem1
        '
        Me.ComboItem1.Text = "Cmdlet"
        '
        'ComboItem2
        '
        Me.ComboItem2.Text = "Function"
        '
        'LabelX3
        '
        Me.LabelX3.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LabelX3.Location = New System.Drawing.Point(12, 111)
        Me.LabelX3.Name = "LabelX3"
        Me.LabelX3.Size = New System.Drawing.Size(42, 23)
        Me.LabelX3.TabIndex = 5
        Me.LabelX3.Text = "Name:"
        '
        'Clone_Button
        '
        Me.Clone_Button.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.Clone_Button.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Clone_Button.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueOrb
        Me.Clone_Button.Enabled = False
        Me.Clone_Button.Location = New System.Drawing.Point(457, 111)
        Me.Clone_Button.Name = "Clone_Button"
        Me.Clone_Button.Size = New System.Drawing.Size(64, 23)
        Me.Clone_Button.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.Clone_Button.TabIndex = 3
        Me.Clone_Button.Text = "&Clone"
        '
        'ComboBoxExName
        '
        Me.ComboBoxExName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ComboBoxExName.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.ComboBoxExName.DisplayMember = "Text"
        Me.ComboBoxExName.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.ComboBoxExName.FormattingEnabled = True
        Me.ComboBoxExName.ItemHeight = 14
        Me.ComboBoxExName.Location = New System.Drawing.Point(60, 114)
        Me.ComboBoxExName.Name = "ComboBoxExName"
        Me.ComboBoxExName.Size = New System.Drawing.Size(391, 20)
        Me.ComboBoxExName.Sorted = True
        Me.ComboBoxExName.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.ComboBoxExName.TabIndex = 2
        Me.ComboBoxExName.WatermarkText = "<Select Cmdlet or Function to Clone>"
        '
        'LabelX4
        '
        Me.LabelX4.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelX4.BackColor = System.Drawing.Color.FromArgb(CType(CType(194, Byte), Integer), CType(CType(217, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.LabelX4.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LabelX4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelX4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LabelX4.Location = New System.Drawing.Point(72, 12)
        Me.LabelX4.Name = "LabelX4"
        Me.LabelX4.Size = New System.Drawing.Size(449, 67)
        Me.LabelX4.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.LabelX4.TabIndex = 7
        Me.LabelX4.Text = resources.GetString("LabelX4.Text")
        Me.LabelX4.TextLineAlignment = System.Drawing.StringAlignment.Near
        '
        'ButtonXClose
        '
        Me.ButtonXClose.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonXClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonXClose.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueOrb
        Me.ButtonXClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonXClose.Location = New System.Drawing.Point(457, 392)
        Me.ButtonXClose.Name = "ButtonXClose"
        Me.ButtonXClose.Size = New System.Drawing.Size(64, 23)
        Me.ButtonXClose.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.ButtonXClose.TabIndex = 5
        Me.ButtonXClose.Text = "Close"
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = Global.PSP.My.Resources.Resources.information
        Me.PictureBox1.Location = New System.Drawing.Point(12, 12)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(54, 50)
        Me.PictureBox1.TabIndex = 14
        Me.PictureBox1.TabStop = False
        '
        'dlgCloneParam
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me.ButtonXClose
        Me.ClientSize = New System.Drawing.Size(533, 427)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.ButtonXClose)
        Me.Controls.Add(Me.LabelX4)
        Me.Controls.Add(Me.ComboBoxExName)
        Me.Controls.Add(Me.Clone_Button)
        Me.Controls.Add(Me.LabelX3)
        Me.Controls.Add(Me.ComboBoxExType)
        Me.Controls.Add(Me.LabelX2)
        Me.Controls.Add(Me.TextBoxXResult)
        Me.Controls.Add(Me.LabelX1)
        Me.DoubleBuffered = True
        Me.EnableGlass = False
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(549, 461)
        Me.Name = "dlgCloneParam"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Clone Parameters"
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
