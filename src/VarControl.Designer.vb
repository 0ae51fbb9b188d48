<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class VarControl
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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(VarControl))
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.ToolStrip1 = New DevComponents.DotNetBar.Bar
        Me.ButtonCat = New DevComponents.DotNetBar.ButtonItem
        Me.ButtonNoCat = New DevComponents.DotNetBar.ButtonItem
        Me.ToolStripButton1 = New DevComponents.DotNetBar.ButtonItem
        Me.inpRegEx = New DevComponents.DotNetBar.TextBoxItem
        Me.ButtonItem1 = New DevComponents.DotNetBar.ButtonItem
        Me.LabelItem1 = New DevComponents.DotNetBar.LabelItem
        Me.PsObjectGrid1 = New PSObjectGrid
        CType(Me.ToolStrip1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "green1")
        Me.ImageList1.Images.SetKeyName(1, "yellow1")
        Me.ImageList1.Images.SetKeyName(2, "white1")
        Me.ImageList1.Images.SetKeyName(3, "red1")
        Me.ImageList1.Images.SetKeyName(4, "nav_right_blue.png")
        Me.ImageList1.Images.SetKeyName(5, "lock")
        Me.ImageList1.Images.SetKeyName(6, "lockgray")
        Me.ImageList1.Images.SetKeyName(7, "red")
        Me.ImageList1.Images.SetKeyName(8, "white")
        Me.ImageList1.Images.SetKeyName(9, "green")
        Me.ImageList1.Images.SetKeyName(10, "yellow")
        Me.ImageList1.Images.SetKeyName(11, "star_yellow_new.png")
        Me.ImageList1.Images.SetKeyName(12, "star_yellow.png")
        Me.ImageList1.Images.SetKeyName(13, "star_grey.png")
        Me.ImageList1.Images.SetKeyName(14, "star_green.png")
        '
        'ToolStrip1
        '
        Me.ToolStrip1.ColorScheme.BarBackground = System.Drawing.SystemColors.Control
        Me.ToolStrip1.ColorScheme.BarBackground2 = System.Drawing.SystemColors.Control
        resources.ApplyResources(Me.ToolStrip1, "ToolStrip1")
        Me.ToolStrip1.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ButtonCat, Me.ButtonNoCat, Me.ToolStripButton1, Me.inpRegEx, Me.ButtonItem1, Me.LabelItem1})
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Stretch = True
        Me.ToolStrip1.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.ToolStrip1.TabStop = False
        '
        'ButtonCat
        '
        Me.ButtonCat.Image = My.Resources.Resources.categoriesTrans
        Me.ButtonCat.Name = "ButtonCat"
        resources.ApplyResources(Me.ButtonCat, "ButtonCat")
        '
        'ButtonNoCat
        '
        Me.ButtonNoCat.Checked = True
        Me.ButtonNoCat.Image = My.Resources.Resources.sortTrans
        Me.ButtonNoCat.Name = "ButtonNoCat"
        resources.ApplyResources(Me.ButtonNoCat, "ButtonNoCat")
        '
        'ToolStripButton1
        '
        Me.ToolStripButton1.AccessibleDescription = Nothing
        Me.ToolStripButton1.AccessibleName = Nothing
        Me.ToolStripButton1.Image = CType(resources.GetObject("ToolStripButton1.Image"), System.Drawing.Image)
        Me.ToolStripButton1.Name = "ToolStripButton1"
        resources.ApplyResources(Me.ToolStripButton1, "ToolStripButton1")
        '
        'inpRegEx
        '
        Me.inpRegEx.AccessibleDescription = Nothing
        Me.inpRegEx.AccessibleName = Nothing
        Me.inpRegEx.BeginGroup = True
        Me.inpRegEx.Name = "inpRegEx"
        Me.inpRegEx.TextBoxWidth = 100
        Me.inpRegEx.WatermarkColor = System.Drawing.SystemColors.GrayText
        resources.ApplyResources(Me.inpRegEx, "inpRegEx")
        '
        'ButtonItem1
        '
        Me.ButtonItem1.Enabled = False
        Me.ButtonItem1.Image = My.Resources.Resources.delete
        Me.ButtonItem1.Name = "ButtonItem1"
        resources.ApplyResources(Me.ButtonItem1, "ButtonItem1")
        '
        'LabelItem1
        '
        Me.LabelItem1.BeginGroup = True
        Me.LabelItem1.Name = "LabelItem1"
        Me.LabelItem1.PaddingLeft = 20
        Me.LabelItem1.Stretch = True
        resources.ApplyResources(Me.LabelItem1, "LabelItem1")
        Me.LabelItem1.Visible = False
        '
        'PsObjectGrid1
        '
        resources.ApplyResources(Me.PsObjectGrid1, "PsObjectGrid1")
        Me.PsObjectGrid1.Name = "PsObjectGrid1"
        Me.PsObjectGrid1.ShowCategories = True
        '
        'VarControl
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.PsObjectGrid1)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Name = "VarControl"
        CType(Me.ToolStrip1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents ToolStrip1 As DevComponents.DotNetBar.Bar
    Friend WithEvents inpRegEx As DevComponents.DotNetBar.TextBoxItem
    Friend WithEvents ToolStripButton1 As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents PsObjectGrid1 As PSObjectGrid
    Friend WithEvents ButtonNoCat As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ButtonCat As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ButtonItem1 As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents LabelItem1 As DevComponents.DotNetBar.LabelItem

End Class
