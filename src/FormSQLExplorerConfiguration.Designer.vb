<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormSQLExplorerConfiguration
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormSQLExplorerConfiguration))
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog
        Me.AdvTreeSetting = New DevComponents.AdvTree.AdvTree
        Me.Node1 = New DevComponents.AdvTree.Node
        Me.ElementStyle1 = New DevComponents.DotNetBar.ElementStyle
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.ButtonCancel = New DevComponents.DotNetBar.ButtonX
        Me.ButtonOK = New DevComponents.DotNetBar.ButtonX
        Me.UserControlSQLExplorerSetup1 = New PSP.UserControlSQLExplorerSetup
        CType(Me.AdvTreeSetting, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'AdvTreeSetting
        '
        Me.AdvTreeSetting.AccessibleRole = System.Windows.Forms.AccessibleRole.Outline
        Me.AdvTreeSetting.AllowDrop = True
        Me.AdvTreeSetting.AllowUserToResizeColumns = False
        Me.AdvTreeSetting.BackColor = System.Drawing.SystemColors.Window
        '
        '
        '
        Me.AdvTreeSetting.BackgroundStyle.Class = "TreeBorderKey"
        Me.AdvTreeSetting.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.AdvTreeSetting.ColumnsVisible = False
        Me.AdvTreeSetting.ExpandButtonType = DevComponents.AdvTree.eExpandButtonType.Triangle
        Me.AdvTreeSetting.GridColumnLines = False
        Me.AdvTreeSetting.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.AdvTreeSetting.Location = New System.Drawing.Point(3, 3)
        Me.AdvTreeSetting.Name = "AdvTreeSetting"
        Me.AdvTreeSetting.Nodes.AddRange(New DevComponents.AdvTree.Node() {Me.Node1})
        Me.AdvTreeSetting.NodeStyle = Me.ElementStyle1
        Me.AdvTreeSetting.PathSeparator = ";"
        Me.AdvTreeSetting.Size = New System.Drawing.Size(309, 346)
        Me.AdvTreeSetting.Styles.Add(Me.ElementStyle1)
        Me.AdvTreeSetting.TabIndex = 6
        '
        'Node1
        '
        Me.Node1.Name = "Node1"
        '
        'ElementStyle1
        '
        Me.ElementStyle1.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ElementStyle1.Name = "ElementStyle1"
        Me.ElementStyle1.TextColor = System.Drawing.SystemColors.ControlText
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.ButtonCancel)
        Me.Panel1.Controls.Add(Me.ButtonOK)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 410)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(680, 46)
        Me.Panel1.TabIndex = 49
        '
        'ButtonCancel
        '
        Me.ButtonCancel.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonCancel.ColorTable = CType(3, DevComponents.DotNetBar.eButtonColor)
        Me.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonCancel.Location = New System.Drawing.Point(593, 11)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Size = New System.Drawing.Size(75, 23)
        Me.ButtonCancel.Style = CType(8, DevComponents.DotNetBar.eDotNetBarStyle)
        Me.ButtonCancel.TabIndex = 3
        Me.ButtonCancel.Text = "Cancel"
        '
        'ButtonOK
        '
        Me.ButtonOK.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.ButtonOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonOK.ColorTable = CType(3, DevComponents.DotNetBar.eButtonColor)
        Me.ButtonOK.Location = New System.Drawing.Point(512, 11)
        Me.ButtonOK.Name = "ButtonOK"
        Me.ButtonOK.Size = New System.Drawing.Size(75, 23)
        Me.ButtonOK.Style = CType(8, DevComponents.DotNetBar.eDotNetBarStyle)
        Me.ButtonOK.TabIndex = 2
        Me.ButtonOK.Text = "OK"
        '
        'UserControlSQLExplorerSetup1
        '
        Me.UserControlSQLExplorerSetup1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.UserControlSQLExplorerSetup1.Location = New System.Drawing.Point(0, 0)
        Me.UserControlSQLExplorerSetup1.Name = "UserControlSQLExplorerSetup1"
        Me.UserControlSQLExplorerSetup1.Size = New System.Drawing.Size(680, 407)
        Me.UserControlSQLExplorerSetup1.TabIndex = 1
        Me.UserControlSQLExplorerSetup1.xmlfilename = Nothing
        '
        'FormSQLExplorerConfiguration
        '
        Me.AcceptButton = Me.ButtonOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.ButtonCancel
        Me.ClientSize = New System.Drawing.Size(680, 456)
        Me.Controls.Add(Me.UserControlSQLExplorerSetup1)
        Me.Controls.Add(Me.Panel1)
        Me.EnableGlass = False
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormSQLExplorerConfiguration"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "SQL Servers Configuration"
        CType(Me.AdvTreeSetting, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents AdvTreeSetting As DevComponents.AdvTree.AdvTree
    Friend WithEvents ElementStyle1 As DevComponents.DotNetBar.ElementStyle
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents ButtonCancel As DevComponents.DotNetBar.ButtonX
    Friend WithEvents ButtonOK As DevComponents.DotNetBar.ButtonX
    Friend WithEvents Node1 As DevComponents.AdvTree.Node
    Public WithEvents UserControlSQLExplorerSetup1 As PSP.UserControlSQLExplorerSetup
End Class
