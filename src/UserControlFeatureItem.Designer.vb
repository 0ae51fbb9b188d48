<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UserControlFeatureItem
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(UserControlFeatureItem))
        Me.PictureBoxIcon = New System.Windows.Forms.PictureBox()
        Me.LabelXTitle = New DevComponents.DotNetBar.LabelX()
        Me.LabelXDescription = New DevComponents.DotNetBar.LabelX()
        Me.LabelXLink = New DevComponents.DotNetBar.LabelX()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Panel2 = New System.Windows.Forms.Panel()
        CType(Me.PictureBoxIcon, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.SuspendLayout()
        'PictureBoxIcon
        Me.PictureBoxIcon.BackColor = System.Drawing.Color.Transparent
        Me.PictureBoxIcon.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PictureBoxIcon.Image = My.Resources.Resources.powershelllogo32
        Me.PictureBoxIcon.Location = New System.Drawing.Point(5, 5)
        Me.PictureBoxIcon.Name = "PictureBoxIcon"
        Me.PictureBoxIcon.Padding = New System.Windows.Forms.Padding(10)
        Me.PictureBoxIcon.Size = New System.Drawing.Size(165, 165)
        Me.PictureBoxIcon.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBoxIcon.TabIndex = 0
        Me.PictureBoxIcon.TabStop = False
        'LabelXTitle
        Me.LabelXTitle.BackColor = System.Drawing.Color.Transparent
        Me.LabelXTitle.BackgroundStyle.BackColor = System.Drawing.Color.Transparent
        Me.LabelXTitle.BackgroundStyle.BackColor2 = System.Drawing.Color.Transparent
        Me.LabelXTitle.BackgroundStyle.Class = My.Resources.Messages.txtTrial1
        Me.LabelXTitle.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LabelXTitle.Dock = System.Windows.Forms.DockStyle.Top
        Me.LabelXTitle.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelXTitle.Location = New System.Drawing.Point(10, 10)
        Me.LabelXTitle.Name = "LabelXTitle"
        Me.LabelXTitle.Size = New System.Drawing.Size(250, 20)
        Me.LabelXTitle.TabIndex = 1
        Me.LabelXTitle.Text = "<b>1</b>" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "<br></br>" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "2"
        Me.LabelXTitle.TextLineAlignment = System.Drawing.StringAlignment.Near
        'LabelXDescription
        Me.LabelXDescription.BackColor = System.Drawing.Color.Transparent
        Me.LabelXDescription.BackgroundStyle.BackColor = System.Drawing.Color.Transparent
        Me.LabelXDescription.BackgroundStyle.BackColor2 = System.Drawing.Color.Transparent
        Me.LabelXDescription.BackgroundStyle.Class = My.Resources.Messages.txtTrial1
        Me.LabelXDescription.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LabelXDescription.Dock = System.Windows.Forms.DockStyle.Top
        Me.LabelXDescription.Location = New System.Drawing.Point(10, 30)
        Me.LabelXDescription.Name = "LabelXDescription"
        Me.LabelXDescription.Size = New System.Drawing.Size(250, 60)
        Me.LabelXDescription.TabIndex = 2
        Me.LabelXDescription.WordWrap = True
        'LabelXLink
        Me.LabelXLink.BackColor = System.Drawing.Color.Transparent
        Me.LabelXLink.BackgroundStyle.BackColor = System.Drawing.Color.Transparent
        Me.LabelXLink.BackgroundStyle.BackColor2 = System.Drawing.Color.Transparent
        Me.LabelXLink.BackgroundStyle.Class = My.Resources.Messages.txtTrial1
        Me.LabelXLink.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LabelXLink.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LabelXLink.Location = New System.Drawing.Point(10, 90)
        Me.LabelXLink.Name = "LabelXLink"
        Me.LabelXLink.Size = New System.Drawing.Size(250, 75)
        Me.LabelXLink.TabIndex = 3
        Me.LabelXLink.Text = resources.GetString("LabelXLink.Text")
        Me.LabelXLink.TextLineAlignment = System.Drawing.StringAlignment.Near
        Me.LabelXLink.WordWrap = True
        'Panel1
        Me.Panel1.BackColor = System.Drawing.Color.Transparent
        Me.Panel1.Controls.Add(Me.LabelXLink)
        Me.Panel1.Controls.Add(Me.LabelXDescription)
        Me.Panel1.Controls.Add(Me.LabelXTitle)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(175, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Padding = New System.Windows.Forms.Padding(10, 10, 15, 10)
        Me.Panel1.Size = New System.Drawing.Size(275, 175)
        Me.Panel1.TabIndex = 2
        'Panel2
        Me.Panel2.Controls.Add(Me.PictureBoxIcon)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel2.Location = New System.Drawing.Point(0, 0)
        Me.Panel2.MinimumSize = New System.Drawing.Size(175, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Padding = New System.Windows.Forms.Padding(5)
        Me.Panel2.Size = New System.Drawing.Size(175, 175)
        Me.Panel2.TabIndex = 3
        'UserControlFeatureItem
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Panel2)
        Me.Name = "UserControlFeatureItem"
        Me.Size = New System.Drawing.Size(450, 175)
        CType(Me.PictureBoxIcon, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PictureBoxIcon As System.Windows.Forms.PictureBox
    Friend WithEvents LabelXTitle As DevComponents.DotNetBar.LabelX
    Friend WithEvents LabelXDescription As DevComponents.DotNetBar.LabelX
    Friend WithEvents LabelXLink As DevComponents.DotNetBar.LabelX
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel

End Class
