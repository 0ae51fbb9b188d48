<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UserControlNews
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
        Me.LabelXLinks = New DevComponents.DotNetBar.LabelX()
        Me.PanelExNews = New DevComponents.DotNetBar.PanelEx()
        Me.SuspendLayout()
        '
        'LabelXLinks
        '
        Me.LabelXLinks.BackColor = System.Drawing.Color.Transparent
        Me.LabelXLinks.BackgroundStyle.Class = My.Resources.Messages.licInfo2
        Me.LabelXLinks.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LabelXLinks.Dock = System.Windows.Forms.DockStyle.Top
        Me.LabelXLinks.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelXLinks.Location = New System.Drawing.Point(0, 0)
        Me.LabelXLinks.Name = "LabelXLinks"
        Me.LabelXLinks.Size = New System.Drawing.Size(610, 32)
        Me.LabelXLinks.TabIndex = 1
        Me.LabelXLinks.Text = "Links"
        '
        'PanelExNews
        '
        Me.PanelExNews.AutoScroll = True
        Me.PanelExNews.CanvasColor = System.Drawing.Color.Transparent
        Me.PanelExNews.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.PanelExNews.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelExNews.Location = New System.Drawing.Point(0, 32)
        Me.PanelExNews.Name = "PanelExNews"
        Me.PanelExNews.Size = New System.Drawing.Size(610, 286)
        Me.PanelExNews.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.PanelExNews.Style.BackColor1.Color = System.Drawing.Color.Transparent
        Me.PanelExNews.Style.BackColor2.Color = System.Drawing.Color.Transparent
        Me.PanelExNews.Style.BorderColor.Color = System.Drawing.Color.Transparent
        Me.PanelExNews.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.ItemText
        Me.PanelExNews.Style.GradientAngle = 90
        Me.PanelExNews.TabIndex = 2
        Me.PanelExNews.ThemeAware = True
        '
        'UserControlNews
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Transparent
        Me.Controls.Add(Me.PanelExNews)
        Me.Controls.Add(Me.LabelXLinks)
        Me.Name = "UserControlNews"
        Me.Size = New System.Drawing.Size(610, 318)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents LabelXLinks As DevComponents.DotNetBar.LabelX
    Friend WithEvents PanelExNews As DevComponents.DotNetBar.PanelEx
End Class
