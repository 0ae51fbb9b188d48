<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgProperties
    Inherits System.Windows.Forms.Form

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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgProperties))
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.lblVersion = New System.Windows.Forms.Label()
        Me.lblLabelVersion = New System.Windows.Forms.Label()
        Me.TextBoxTags = New System.Windows.Forms.TextBox()
        Me.LabelTags = New System.Windows.Forms.Label()
        Me.txtShortcut = New System.Windows.Forms.TextBox()
        Me.lblShortcut = New System.Windows.Forms.Label()
        Me.txtDescription = New System.Windows.Forms.TextBox()
        Me.lblDescription = New System.Windows.Forms.Label()
        Me.pnlLine = New System.Windows.Forms.Panel()
        Me.lblModified = New System.Windows.Forms.Label()
        Me.lblCreated = New System.Windows.Forms.Label()
        Me.lblLblModified = New System.Windows.Forms.Label()
        Me.lblLblCreated = New System.Windows.Forms.Label()
        Me.imgType = New System.Windows.Forms.PictureBox()
        Me.lblContent = New System.Windows.Forms.Label()
        Me.txtContent = New System.Windows.Forms.TextBox()
        Me.txtName = New System.Windows.Forms.TextBox()
        Me.CheckBoxEmbed = New System.Windows.Forms.CheckBox()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.DialogNodesImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.ButtonUnBlock = New System.Windows.Forms.Button()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.TabPage1.SuspendLayout()
        CType(Me.imgType, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabControl1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.Location = New System.Drawing.Point(374, 11)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(67, 23)
        Me.btnOK.TabIndex = 0
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(446, 11)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(67, 23)
        Me.btnCancel.TabIndex = 1
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.lblVersion)
        Me.TabPage1.Controls.Add(Me.lblLabelVersion)
        Me.TabPage1.Controls.Add(Me.TextBoxTags)
        Me.TabPage1.Controls.Add(Me.LabelTags)
        Me.TabPage1.Controls.Add(Me.txtShortcut)
        Me.TabPage1.Controls.Add(Me.lblShortcut)
        Me.TabPage1.Controls.Add(Me.txtDescription)
        Me.TabPage1.Controls.Add(Me.lblDescription)
        Me.TabPage1.Controls.Add(Me.pnlLine)
        Me.TabPage1.Controls.Add(Me.lblModified)
        Me.TabPage1.Controls.Add(Me.lblCreated)
        Me.TabPage1.Controls.Add(Me.lblLblModified)
        Me.TabPage1.Controls.Add(Me.lblLblCreated)
        Me.TabPage1.Controls.Add(Me.imgType)
        Me.TabPage1.Controls.Add(Me.lblContent)
        Me.TabPage1.Controls.Add(Me.txtContent)
        Me.TabPage1.Controls.Add(Me.txtName)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(484, 346)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "General"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'lblVersion
        '
        Me.lblVersion.AutoSize = True
        Me.lblVersion.Location = New System.Drawing.Point(72, 146)
        Me.lblVersion.Name = "lblVersion"
        Me.lblVersion.Size = New System.Drawing.Size(48, 13)
        Me.lblVersion.TabIndex = 20
        Me.lblVersion.Text = "(Version)"
        '
        'lblLabelVersion
        '
        Me.lblLabelVersion.AutoSize = True
        Me.lblLabelVersion.Location = New System.Drawing.Point(3, 146)
        Me.lblLabelVersion.Name = "lblLabelVersion"
        Me.lblLabelVersion.Size = New System.Drawing.Size(45, 13)
        Me.lblLabelVersion.TabIndex = 19
        Me.lblLabelVersion.Text = "Version:"
        '
        'TextBoxTags
        '
        Me.TextBoxTags.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBoxTags.Location = New System.Drawing.Point(72, 87)
        Me.TextBoxTags.Name = "TextBoxTags"
        Me.TextBoxTags.Size = New System.Drawing.Size(406, 20)
        Me.TextBoxTags.TabIndex = 17
        '
        'LabelTags
        '
        Me.LabelTags.AutoSize = True
        Me.LabelTags.Location = New System.Drawing.Point(3, 90)
        Me.LabelTags.Name = "LabelTags"
        Me.LabelTags.Size = New System.Drawing.Size(34, 13)
        Me.LabelTags.TabIndex = 18
        Me.LabelTags.Text = "Tags:"
        '
        'txtShortcut
        '
        Me.txtShortcut.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtShortcut.Location = New System.Drawing.Point(72, 113)
        Me.txtShortcut.Name = "txtShortcut"
        Me.txtShortcut.Size = New System.Drawing.Size(406, 20)
        Me.txtShortcut.TabIndex = 15
        '
        'lblShortcut
        '
        Me.lblShortcut.AutoSize = True
        Me.lblShortcut.Location = New System.Drawing.Point(3, 116)
        Me.lblShortcut.Name = "lblShortcut"
        Me.lblShortcut.Size = New System.Drawing.Size(50, 13)
        Me.lblShortcut.TabIndex = 16
        Me.lblShortcut.Text = "Shortcut:"
        '
        'txtDescription
        '
        Me.txtDescription.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtDescription.Location = New System.Drawing.Point(72, 40)
        Me.txtDescription.Multiline = True
        Me.txtDescription.Name = "txtDescription"
        Me.txtDescription.Size = New System.Drawing.Size(406, 41)
        Me.txtDescription.TabIndex = 1
        '
        'lblDescription
        '
        Me.lblDescription.AutoSize = True
        Me.lblDescription.Location = New System.Drawing.Point(3, 40)
        Me.lblDescription.Name = "lblDescription"
        Me.lblDescription.Size = New System.Drawing.Size(63, 13)
        Me.lblDescription.TabIndex = 13
        Me.lblDescription.Text = "Description:"
        '
        'pnlLine
        '
        Me.pnlLine.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlLine.BackColor = System.Drawing.Color.Gray
        Me.pnlLine.Location = New System.Drawing.Point(3, 32)
        Me.pnlLine.Name = "pnlLine"
        Me.pnlLine.Size = New System.Drawing.Size(475, 1)
        Me.pnlLine.TabIndex = 12
        '
        'lblModified
        '
        Me.lblModified.AutoSize = True
        Me.lblModified.Location = New System.Drawing.Point(72, 192)
        Me.lblModified.Name = "lblModified"
        Me.lblModified.Size = New System.Drawing.Size(53, 13)
        Me.lblModified.TabIndex = 9
        Me.lblModified.Text = "(Modified)"
        '
        'lblCreated
        '
        Me.lblCreated.AutoSize = True
        Me.lblCreated.Location = New System.Drawing.Point(72, 170)
        Me.lblCreated.Name = "lblCreated"
        Me.lblCreated.Size = New System.Drawing.Size(50, 13)
        Me.lblCreated.TabIndex = 8
        Me.lblCreated.Text = "(Created)"
        '
        'lblLblModified
        '
        Me.lblLblModified.AutoSize = True
        Me.lblLblModified.Location = New System.Drawing.Point(3, 192)
        Me.lblLblModified.Name = "lblLblModified"
        Me.lblLblModified.Size = New System.Drawing.Size(50, 13)
        Me.lblLblModified.TabIndex = 7
        Me.lblLblModified.Text = "Modified:"
        '
        'lblLblCreated
        '
        Me.lblLblCreated.AutoSize = True
        Me.lblLblCreated.Location = New System.Drawing.Point(3, 170)
        Me.lblLblCreated.Name = "lblLblCreated"
        Me.lblLblCreated.Size = New System.Drawing.Size(47, 13)
        Me.lblLblCreated.TabIndex = 6
        Me.lblLblCreated.Text = "Created:"
        '
        'imgType
        '
        Me.imgType.Location = New System.Drawing.Point(3, 6)
        Me.imgType.Name = "imgType"
        Me.imgType.Size = New System.Drawing.Size(63, 21)
        Me.imgType.TabIndex = 5
        Me.imgType.TabStop = False
        '
        'lblContent
        '
        Me.lblContent.AutoSize = True
        Me.lblContent.Location = New System.Drawing.Point(3, 217)
        Me.lblContent.Name = "lblContent"
        Me.lblContent.Size = New System.Drawing.Size(47, 13)
        Me.lblContent.TabIndex = 4
        Me.lblContent.Text = "Content:"
        '
        'txtContent
        '
        Me.txtContent.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtContent.Location = New System.Drawing.Point(72, 217)
        Me.txtContent.Multiline = True
        Me.txtContent.Name = "txtContent"
        Me.txtContent.ReadOnly = True
        Me.txtContent.Size = New System.Drawing.Size(406, 126)
        Me.txtContent.TabIndex = 2
        '
        'txtName
        '
        Me.txtName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtName.Location = New System.Drawing.Point(72, 6)
        Me.txtName.Name = "txtName"
        Me.txtName.Size = New System.Drawing.Size(406, 20)
        Me.txtName.TabIndex = 0
        '
        'CheckBoxEmbed
        '
        Me.CheckBoxEmbed.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.CheckBoxEmbed.AutoSize = True
        Me.CheckBoxEmbed.Location = New System.Drawing.Point(12, 13)
        Me.CheckBoxEmbed.Name = "CheckBoxEmbed"
        Me.CheckBoxEmbed.Size = New System.Drawing.Size(104, 17)
        Me.CheckBoxEmbed.TabIndex = 14
        Me.CheckBoxEmbed.Text = "Embed in Library"
        Me.CheckBoxEmbed.UseVisualStyleBackColor = True
        '
        'TabControl1
        '
        Me.TabControl1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Location = New System.Drawing.Point(11, 10)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(492, 372)
        Me.TabControl1.TabIndex = 3
        '
        'DialogNodesImageList
        '
        Me.DialogNodesImageList.ImageStream = CType(resources.GetObject("DialogNodesImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.DialogNodesImageList.TransparentColor = System.Drawing.Color.Transparent
        Me.DialogNodesImageList.Images.SetKeyName(0, "folder.png")
        Me.DialogNodesImageList.Images.SetKeyName(1, "console.png")
        Me.DialogNodesImageList.Images.SetKeyName(2, "powershell16.png")
        Me.DialogNodesImageList.Images.SetKeyName(3, "powershell16Link.png")
        Me.DialogNodesImageList.Images.SetKeyName(4, "package.png")
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'ButtonUnBlock
        '
        Me.ButtonUnBlock.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonUnBlock.Location = New System.Drawing.Point(301, 11)
        Me.ButtonUnBlock.Name = "ButtonUnBlock"
        Me.ButtonUnBlock.Size = New System.Drawing.Size(67, 23)
        Me.ButtonUnBlock.TabIndex = 15
        Me.ButtonUnBlock.Text = "Unblock"
        Me.ButtonUnBlock.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.CheckBoxEmbed)
        Me.Panel1.Controls.Add(Me.ButtonUnBlock)
        Me.Panel1.Controls.Add(Me.btnCancel)
        Me.Panel1.Controls.Add(Me.btnOK)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 388)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(523, 44)
        Me.Panel1.TabIndex = 16
        '
        'dlgProperties
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(523, 432)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.TabControl1)
        Me.DoubleBuffered = True
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(530, 433)
        Me.Name = "dlgProperties"
        Me.ShowInTaskbar = False
        Me.Text = "Properties"
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        CType(Me.imgType, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabControl1.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents txtName As System.Windows.Forms.TextBox
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents txtContent As System.Windows.Forms.TextBox
    Friend WithEvents lblContent As System.Windows.Forms.Label
    Friend WithEvents DialogNodesImageList As System.Windows.Forms.ImageList
    Friend WithEvents imgType As System.Windows.Forms.PictureBox
    Friend WithEvents lblModified As System.Windows.Forms.Label
    Friend WithEvents lblCreated As System.Windows.Forms.Label
    Friend WithEvents lblLblModified As System.Windows.Forms.Label
    Friend WithEvents lblLblCreated As System.Windows.Forms.Label
    Friend WithEvents pnlLine As System.Windows.Forms.Panel
    Friend WithEvents txtDescription As System.Windows.Forms.TextBox
    Friend WithEvents lblDescription As System.Windows.Forms.Label
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents CheckBoxEmbed As System.Windows.Forms.CheckBox
    Friend WithEvents txtShortcut As System.Windows.Forms.TextBox
    Friend WithEvents lblShortcut As System.Windows.Forms.Label
    Friend WithEvents TextBoxTags As System.Windows.Forms.TextBox
    Friend WithEvents LabelTags As System.Windows.Forms.Label
    Friend WithEvents lblVersion As System.Windows.Forms.Label
    Friend WithEvents lblLabelVersion As System.Windows.Forms.Label
    Friend WithEvents ButtonUnBlock As System.Windows.Forms.Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
End Class
