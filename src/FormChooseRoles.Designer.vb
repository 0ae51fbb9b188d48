<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormChooseRoles
    Inherits DevComponents.DotNetBar.Office2007RibbonForm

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormChooseRoles))
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.ButtonCancel = New DevComponents.DotNetBar.ButtonX
        Me.CheckBoxXDnAsk = New DevComponents.DotNetBar.Controls.CheckBoxX
        Me.LabelX1 = New DevComponents.DotNetBar.LabelX
        Me.ItemPanel1 = New DevComponents.DotNetBar.ItemPanel
        Me.ButtonItemSQL = New DevComponents.DotNetBar.ButtonItem
        Me.ButtonItemSharePoint = New DevComponents.DotNetBar.ButtonItem
        Me.ButtonItemOther = New DevComponents.DotNetBar.ButtonItem
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.ButtonCancel)
        Me.Panel1.Controls.Add(Me.CheckBoxXDnAsk)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(5, 280)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(453, 45)
        Me.Panel1.TabIndex = 8
        '
        'ButtonCancel
        '
        Me.ButtonCancel.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonCancel.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonCancel.Location = New System.Drawing.Point(317, 10)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Size = New System.Drawing.Size(96, 23)
        Me.ButtonCancel.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.ButtonCancel.TabIndex = 4
        Me.ButtonCancel.Text = "Cancel"
        Me.ButtonCancel.Visible = False
        '
        'CheckBoxXDnAsk
        '
        Me.CheckBoxXDnAsk.BackColor = System.Drawing.Color.Transparent
        Me.CheckBoxXDnAsk.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.CheckBoxXDnAsk.Location = New System.Drawing.Point(19, 5)
        Me.CheckBoxXDnAsk.Name = "CheckBoxXDnAsk"
        Me.CheckBoxXDnAsk.Size = New System.Drawing.Size(228, 23)
        Me.CheckBoxXDnAsk.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.CheckBoxXDnAsk.TabIndex = 2
        Me.CheckBoxXDnAsk.Text = "Do not ask me again"
        '
        'LabelX1
        '
        Me.LabelX1.BackColor = System.Drawing.Color.Transparent
        Me.LabelX1.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.LabelX1.Location = New System.Drawing.Point(17, 13)
        Me.LabelX1.Name = "LabelX1"
        Me.LabelX1.Size = New System.Drawing.Size(441, 58)
        Me.LabelX1.TabIndex = 10
        Me.LabelX1.Text = "<b>What do you do at your organization?</b>" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & _
            "<br></br>" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "<br></br>" & Global.Microsoft.VisualBasic.ChrW(13) & _
            Global.Microsoft.VisualBasic.ChrW(10) & "This will help us fine tune the PowerShellPlus IDE for you. You can chan" & _
            "ge it later."
        '
        'ItemPanel1
        '
        Me.ItemPanel1.BackgroundStyle.BackColor = System.Drawing.Color.Transparent
        Me.ItemPanel1.BackgroundStyle.BorderColor = System.Drawing.Color.Transparent
        Me.ItemPanel1.BackgroundStyle.Class = "ItemPanel"
        Me.ItemPanel1.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ItemPanel1.ContainerControlProcessDialogKey = True
        Me.ItemPanel1.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ButtonItemSQL, Me.ButtonItemSharePoint, Me.ButtonItemOther})
        Me.ItemPanel1.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.ItemPanel1.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.ItemPanel1.Location = New System.Drawing.Point(24, 77)
        Me.ItemPanel1.Name = "ItemPanel1"
        Me.ItemPanel1.Size = New System.Drawing.Size(414, 197)
        Me.ItemPanel1.TabIndex = 1
        Me.ItemPanel1.Text = "ItemPanel1"
        '
        'ButtonItemSQL
        '
        Me.ButtonItemSQL.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.ButtonItemSQL.Image = My.Resources.Resources.AdminSQL
        Me.ButtonItemSQL.Name = "ButtonItemSQL"
        Me.ButtonItemSQL.Text = resources.GetString("ButtonItemSQL.Text")
        '
        'ButtonItemSharePoint
        '
        Me.ButtonItemSharePoint.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.ButtonItemSharePoint.Image = My.Resources.Resources.AdminSP
        Me.ButtonItemSharePoint.Name = "ButtonItemSharePoint"
        Me.ButtonItemSharePoint.Text = resources.GetString("ButtonItemSharePoint.Text")
        '
        'ButtonItemOther
        '
        Me.ButtonItemOther.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.ButtonItemOther.Image = My.Resources.Resources.AdminIT
        Me.ButtonItemOther.Name = "ButtonItemOther"
        Me.ButtonItemOther.Text = resources.GetString("ButtonItemOther.Text")
        '
        'FormChooseRoles
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.Color.White
        Me.CancelButton = Me.ButtonCancel
        Me.ClientSize = New System.Drawing.Size(463, 327)
        Me.ControlBox = False
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.ItemPanel1)
        Me.Controls.Add(Me.LabelX1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "FormChooseRoles"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "User Role"
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents CheckBoxXDnAsk As DevComponents.DotNetBar.Controls.CheckBoxX
    Friend WithEvents LabelX1 As DevComponents.DotNetBar.LabelX
    Friend WithEvents ItemPanel1 As DevComponents.DotNetBar.ItemPanel
    Friend WithEvents ButtonItemSQL As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ButtonItemSharePoint As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ButtonItemOther As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ButtonCancel As DevComponents.DotNetBar.ButtonX
End Class
