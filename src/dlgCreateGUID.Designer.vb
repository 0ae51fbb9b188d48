<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgCreateGUID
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
        Me.ButtonXCopy = New DevComponents.DotNetBar.ButtonX
        Me.ButtonXCreateGUID = New DevComponents.DotNetBar.ButtonX
        Me.ButtonXExit = New DevComponents.DotNetBar.ButtonX
        Me.LabelX1 = New DevComponents.DotNetBar.LabelX
        Me.GroupPanel1 = New DevComponents.DotNetBar.Controls.GroupPanel
        Me.LabelXGuid = New DevComponents.DotNetBar.LabelX
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.GroupPanel1.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ButtonXCopy
        '
        Me.ButtonXCopy.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonXCopy.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonXCopy.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueWithBackground
        Me.ButtonXCopy.Location = New System.Drawing.Point(244, 12)
        Me.ButtonXCopy.Name = "ButtonXCopy"
        Me.ButtonXCopy.Size = New System.Drawing.Size(75, 23)
        Me.ButtonXCopy.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.ButtonXCopy.TabIndex = 0
        Me.ButtonXCopy.Text = "Copy"
        '
        'ButtonXCreateGUID
        '
        Me.ButtonXCreateGUID.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonXCreateGUID.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonXCreateGUID.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueWithBackground
        Me.ButtonXCreateGUID.Location = New System.Drawing.Point(244, 41)
        Me.ButtonXCreateGUID.Name = "ButtonXCreateGUID"
        Me.ButtonXCreateGUID.Size = New System.Drawing.Size(75, 23)
        Me.ButtonXCreateGUID.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.ButtonXCreateGUID.TabIndex = 1
        Me.ButtonXCreateGUID.Text = "New GUID"
        '
        'ButtonXExit
        '
        Me.ButtonXExit.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonXExit.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonXExit.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueWithBackground
        Me.ButtonXExit.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonXExit.Location = New System.Drawing.Point(244, 70)
        Me.ButtonXExit.Name = "ButtonXExit"
        Me.ButtonXExit.Size = New System.Drawing.Size(75, 23)
        Me.ButtonXExit.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.ButtonXExit.TabIndex = 2
        Me.ButtonXExit.Text = "Exit"
        '
        'LabelX1
        '
        '
        '
        '
        Me.LabelX1.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LabelX1.Location = New System.Drawing.Point(72, 13)
        Me.LabelX1.Name = "LabelX1"
        Me.LabelX1.Size = New System.Drawing.Size(166, 87)
        Me.LabelX1.TabIndex = 3
        Me.LabelX1.Text = "<p>Copy the displayed GUID to the clipboard or generate a new GUID.</p>" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & " "
        Me.LabelX1.TextLineAlignment = System.Drawing.StringAlignment.Near
        '
        'GroupPanel1
        '
        Me.GroupPanel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupPanel1.CanvasColor = System.Drawing.SystemColors.Control
        Me.GroupPanel1.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.GroupPanel1.Controls.Add(Me.LabelXGuid)
        Me.GroupPanel1.Location = New System.Drawing.Point(12, 106)
        Me.GroupPanel1.Name = "GroupPanel1"
        Me.GroupPanel1.Size = New System.Drawing.Size(307, 58)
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
        Me.GroupPanel1.Style.TextAlignment = DevComponents.DotNetBar.eStyleTextAlignment.Center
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
        Me.GroupPanel1.TabIndex = 4
        Me.GroupPanel1.Text = "Result"
        '
        'LabelXGuid
        '
        Me.LabelXGuid.BackColor = System.Drawing.Color.Transparent
        '
        '
        '
        Me.LabelXGuid.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LabelXGuid.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelXGuid.Location = New System.Drawing.Point(4, 3)
        Me.LabelXGuid.Name = "LabelXGuid"
        Me.LabelXGuid.Size = New System.Drawing.Size(292, 24)
        Me.LabelXGuid.TabIndex = 0
        Me.LabelXGuid.Text = "82B8308A-8C24-455E-A39F-BB637C4644BE"
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = My.Resources.Resources.information
        Me.PictureBox1.Location = New System.Drawing.Point(12, 14)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(54, 50)
        Me.PictureBox1.TabIndex = 15
        Me.PictureBox1.TabStop = False
        '
        'dlgCreateGUID
        '
        Me.AcceptButton = Me.ButtonXCopy
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me.ButtonXExit
        Me.ClientSize = New System.Drawing.Size(331, 176)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.GroupPanel1)
        Me.Controls.Add(Me.LabelX1)
        Me.Controls.Add(Me.ButtonXExit)
        Me.Controls.Add(Me.ButtonXCreateGUID)
        Me.Controls.Add(Me.ButtonXCopy)
        Me.DoubleBuffered = True
        Me.EnableGlass = False
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgCreateGUID"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Create GUID"
        Me.GroupPanel1.ResumeLayout(False)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ButtonXCopy As DevComponents.DotNetBar.ButtonX
    Friend WithEvents ButtonXCreateGUID As DevComponents.DotNetBar.ButtonX
    Friend WithEvents ButtonXExit As DevComponents.DotNetBar.ButtonX
    Friend WithEvents LabelX1 As DevComponents.DotNetBar.LabelX
    Friend WithEvents GroupPanel1 As DevComponents.DotNetBar.Controls.GroupPanel
    Friend WithEvents LabelXGuid As DevComponents.DotNetBar.LabelX
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
End Class
