<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgRegExValidator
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgRegExValidator))
        Me.LabelX1 = New DevComponents.DotNetBar.LabelX()
        Me.TextBoxXRegEx = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.RegularExpressionValidator1 = New DevComponents.DotNetBar.Validator.RegularExpressionValidator()
        Me.TextBoxXMatchesFound = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.ButtonXValidate = New DevComponents.DotNetBar.ButtonX()
        Me.LabelX2 = New DevComponents.DotNetBar.LabelX()
        Me.LabelX3 = New DevComponents.DotNetBar.LabelX()
        Me.ButtonXMatch = New DevComponents.DotNetBar.ButtonX()
        Me.RichTextBoxExValue = New DevComponents.DotNetBar.Controls.RichTextBoxEx()
        Me.ButtonXClear = New DevComponents.DotNetBar.ButtonX()
        Me.ButtonXClose = New DevComponents.DotNetBar.ButtonX()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.LabelX4 = New DevComponents.DotNetBar.LabelX()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        'LabelX1
        Me.LabelX1.BackColor = System.Drawing.Color.Transparent
        Me.LabelX1.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LabelX1.Location = New System.Drawing.Point(11, 87)
        Me.LabelX1.Name = "LabelX1"
        Me.LabelX1.Size = New System.Drawing.Size(113, 23)
        Me.LabelX1.TabIndex = 0
        Me.LabelX1.Text = "Regular expression:"
        'TextBoxXRegEx
        Me.TextBoxXRegEx.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBoxXRegEx.Border.Class = "TextBoxBorder"
        Me.TextBoxXRegEx.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.TextBoxXRegEx.ButtonCustom.Image = My.Resources.Resources.copy
        Me.TextBoxXRegEx.ButtonCustom.Visible = True
        Me.TextBoxXRegEx.ButtonCustom2.Image = My.Resources.Resources.delete
        Me.TextBoxXRegEx.ButtonCustom2.Visible = True
        Me.TextBoxXRegEx.Location = New System.Drawing.Point(11, 116)
        Me.TextBoxXRegEx.Name = "TextBoxXRegEx"
        Me.TextBoxXRegEx.Size = New System.Drawing.Size(526, 22)
        Me.TextBoxXRegEx.TabIndex = 1
        Me.TextBoxXRegEx.Text = "\bt[a-z]+\b"
        'RegularExpressionValidator1
        Me.RegularExpressionValidator1.ErrorMessage = "Your error message here."
        Me.RegularExpressionValidator1.HighlightColor = DevComponents.DotNetBar.Validator.eHighlightColor.Red
        'TextBoxXMatchesFound
        Me.TextBoxXMatchesFound.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBoxXMatchesFound.Border.Class = "TextBoxBorder"
        Me.TextBoxXMatchesFound.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.TextBoxXMatchesFound.Location = New System.Drawing.Point(11, 319)
        Me.TextBoxXMatchesFound.Multiline = True
        Me.TextBoxXMatchesFound.Name = "TextBoxXMatchesFound"
        Me.TextBoxXMatchesFound.ReadOnly = True
        Me.TextBoxXMatchesFound.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.TextBoxXMatchesFound.Size = New System.Drawing.Size(528, 119)
        Me.TextBoxXMatchesFound.TabIndex = 7
        'ButtonXValidate
        Me.ButtonXValidate.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonXValidate.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonXValidate.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueWithBackground
        Me.ButtonXValidate.Location = New System.Drawing.Point(545, 115)
        Me.ButtonXValidate.Name = "ButtonXValidate"
        Me.ButtonXValidate.Size = New System.Drawing.Size(64, 23)
        Me.ButtonXValidate.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.ButtonXValidate.TabIndex = 2
        Me.ButtonXValidate.Text = "&Validate"
        'LabelX2
        Me.LabelX2.BackColor = System.Drawing.Color.Transparent
        Me.LabelX2.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LabelX2.Location = New System.Drawing.Point(13, 144)
        Me.LabelX2.Name = "LabelX2"
        Me.LabelX2.Size = New System.Drawing.Size(113, 23)
        Me.LabelX2.TabIndex = 2
        Me.LabelX2.Text = "Value to match:"
        'LabelX3
        Me.LabelX3.BackColor = System.Drawing.Color.Transparent
        Me.LabelX3.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LabelX3.Location = New System.Drawing.Point(13, 290)
        Me.LabelX3.Name = "LabelX3"
        Me.LabelX3.Size = New System.Drawing.Size(53, 23)
        Me.LabelX3.TabIndex = 6
        Me.LabelX3.Text = "Matches:"
        'ButtonXMatch
        Me.ButtonXMatch.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonXMatch.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonXMatch.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueWithBackground
        Me.ButtonXMatch.Location = New System.Drawing.Point(543, 173)
        Me.ButtonXMatch.Name = "ButtonXMatch"
        Me.ButtonXMatch.Size = New System.Drawing.Size(64, 23)
        Me.ButtonXMatch.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.ButtonXMatch.TabIndex = 4
        Me.ButtonXMatch.Text = "&Match"
        'RichTextBoxExValue
        Me.RichTextBoxExValue.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RichTextBoxExValue.BackgroundStyle.Class = "RichTextBoxBorder"
        Me.RichTextBoxExValue.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.RichTextBoxExValue.Location = New System.Drawing.Point(11, 173)
        Me.RichTextBoxExValue.Name = "RichTextBoxExValue"
        Me.RichTextBoxExValue.Size = New System.Drawing.Size(526, 111)
        Me.RichTextBoxExValue.TabIndex = 3
        Me.RichTextBoxExValue.Text = "This is a test string to demonstrate matching on words beginning with lower case " &
    """t"" using the regular expression: \bt[a-z]+\b.  Choose the match type and click " &
    """Match"" to see results."
        'ButtonXClear
        Me.ButtonXClear.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonXClear.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonXClear.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueWithBackground
        Me.ButtonXClear.Location = New System.Drawing.Point(543, 202)
        Me.ButtonXClear.Name = "ButtonXClear"
        Me.ButtonXClear.Size = New System.Drawing.Size(64, 23)
        Me.ButtonXClear.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.ButtonXClear.TabIndex = 5
        Me.ButtonXClear.Text = "&Clear"
        'ButtonXClose
        Me.ButtonXClose.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonXClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonXClose.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueWithBackground
        Me.ButtonXClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonXClose.Location = New System.Drawing.Point(545, 415)
        Me.ButtonXClose.Name = "ButtonXClose"
        Me.ButtonXClose.Size = New System.Drawing.Size(64, 23)
        Me.ButtonXClose.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.ButtonXClose.TabIndex = 6
        Me.ButtonXClose.Text = "Close"
        'PictureBox1
        Me.PictureBox1.Image = My.Resources.Resources.information
        Me.PictureBox1.Location = New System.Drawing.Point(12, 12)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(54, 50)
        Me.PictureBox1.TabIndex = 16
        Me.PictureBox1.TabStop = False
        'LabelX4
        Me.LabelX4.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LabelX4.BackColor = System.Drawing.Color.FromArgb(CType(CType(194, Byte), Integer), CType(CType(217, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.LabelX4.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LabelX4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelX4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LabelX4.Location = New System.Drawing.Point(72, 12)
        Me.LabelX4.Name = "LabelX4"
        Me.LabelX4.Size = New System.Drawing.Size(535, 69)
        Me.LabelX4.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.LabelX4.TabIndex = 15
        Me.LabelX4.Text = resources.GetString("LabelX4.Text")
        Me.LabelX4.TextLineAlignment = System.Drawing.StringAlignment.Near
        'dlgRegExValidator
        Me.AcceptButton = Me.ButtonXValidate
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me.ButtonXClose
        Me.ClientSize = New System.Drawing.Size(621, 450)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.LabelX4)
        Me.Controls.Add(Me.ButtonXClose)
        Me.Controls.Add(Me.ButtonXClear)
        Me.Controls.Add(Me.RichTextBoxExValue)
        Me.Controls.Add(Me.TextBoxXMatchesFound)
        Me.Controls.Add(Me.TextBoxXRegEx)
        Me.Controls.Add(Me.LabelX3)
        Me.Controls.Add(Me.ButtonXMatch)
        Me.Controls.Add(Me.LabelX1)
        Me.Controls.Add(Me.ButtonXValidate)
        Me.Controls.Add(Me.LabelX2)
        Me.DoubleBuffered = True
        Me.EnableGlass = False
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(637, 484)
        Me.Name = "dlgRegExValidator"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Regular Expression Validator"
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents LabelX1 As DevComponents.DotNetBar.LabelX
    Friend WithEvents TextBoxXMatchesFound As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents RegularExpressionValidator1 As DevComponents.DotNetBar.Validator.RegularExpressionValidator
    Friend WithEvents TextBoxXRegEx As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents LabelX3 As DevComponents.DotNetBar.LabelX
    Friend WithEvents ButtonXMatch As DevComponents.DotNetBar.ButtonX
    Friend WithEvents ButtonXValidate As DevComponents.DotNetBar.ButtonX
    Friend WithEvents LabelX2 As DevComponents.DotNetBar.LabelX
    Friend WithEvents RichTextBoxExValue As DevComponents.DotNetBar.Controls.RichTextBoxEx
    Friend WithEvents ButtonXClear As DevComponents.DotNetBar.ButtonX
    Friend WithEvents ButtonXClose As DevComponents.DotNetBar.ButtonX
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents LabelX4 As DevComponents.DotNetBar.LabelX
End Class
