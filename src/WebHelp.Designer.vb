<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class WebHelp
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
        Me.PanelTree = New System.Windows.Forms.Panel
        Me.TreeViewTopics = New System.Windows.Forms.TreeView
        Me.TextBoxXSearch = New DevComponents.DotNetBar.Controls.TextBoxX
        Me.ExpandableSplitter1 = New DevComponents.DotNetBar.ExpandableSplitter
        Me.PanelToolbar = New System.Windows.Forms.Panel
        Me.ButtonXTopMost = New DevComponents.DotNetBar.ButtonX
        Me.ButtonXForward = New DevComponents.DotNetBar.ButtonX
        Me.ButtonXBack = New DevComponents.DotNetBar.ButtonX
        Me._htmlHelpControl = New System.Windows.Forms.WebBrowser
        Me.TextBoxPlain = New System.Windows.Forms.RichTextBox
        Me.PanelTree.SuspendLayout()
        Me.PanelToolbar.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelTree
        '
        Me.PanelTree.Controls.Add(Me.TreeViewTopics)
        Me.PanelTree.Controls.Add(Me.TextBoxXSearch)
        Me.PanelTree.Dock = System.Windows.Forms.DockStyle.Left
        Me.PanelTree.Location = New System.Drawing.Point(0, 0)
        Me.PanelTree.Name = "PanelTree"
        Me.PanelTree.Size = New System.Drawing.Size(230, 450)
        Me.PanelTree.TabIndex = 0
        '
        'TreeViewTopics
        '
        Me.TreeViewTopics.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreeViewTopics.HideSelection = False
        Me.TreeViewTopics.Location = New System.Drawing.Point(0, 20)
        Me.TreeViewTopics.Name = "TreeViewTopics"
        Me.TreeViewTopics.Size = New System.Drawing.Size(230, 430)
        Me.TreeViewTopics.TabIndex = 1
        '
        'TextBoxXSearch
        '
        Me.TextBoxXSearch.Border.Class = "TextBoxBorder"
        Me.TextBoxXSearch.Dock = System.Windows.Forms.DockStyle.Top
        Me.TextBoxXSearch.Location = New System.Drawing.Point(0, 0)
        Me.TextBoxXSearch.Name = "TextBoxXSearch"
        Me.TextBoxXSearch.Size = New System.Drawing.Size(230, 20)
        Me.TextBoxXSearch.TabIndex = 0
        Me.TextBoxXSearch.WatermarkText = "Search help (press Enter)"
        '
        'ExpandableSplitter1
        '
        Me.ExpandableSplitter1.Dock = System.Windows.Forms.DockStyle.Left
        Me.ExpandableSplitter1.ExpandableControl = Me.PanelTree
        Me.ExpandableSplitter1.Location = New System.Drawing.Point(230, 0)
        Me.ExpandableSplitter1.Name = "ExpandableSplitter1"
        Me.ExpandableSplitter1.Size = New System.Drawing.Size(4, 450)
        Me.ExpandableSplitter1.TabIndex = 1
        Me.ExpandableSplitter1.TabStop = False
        '
        'PanelToolbar
        '
        Me.PanelToolbar.Controls.Add(Me.ButtonXForward)
        Me.PanelToolbar.Controls.Add(Me.ButtonXBack)
        Me.PanelToolbar.Controls.Add(Me.ButtonXTopMost)
        Me.PanelToolbar.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelToolbar.Location = New System.Drawing.Point(234, 0)
        Me.PanelToolbar.Name = "PanelToolbar"
        Me.PanelToolbar.Padding = New System.Windows.Forms.Padding(2)
        Me.PanelToolbar.Size = New System.Drawing.Size(416, 27)
        Me.PanelToolbar.TabIndex = 2
        '
        'ButtonXTopMost
        '
        Me.ButtonXTopMost.Dock = System.Windows.Forms.DockStyle.Right
        Me.ButtonXTopMost.Location = New System.Drawing.Point(334, 2)
        Me.ButtonXTopMost.Name = "ButtonXTopMost"
        Me.ButtonXTopMost.Size = New System.Drawing.Size(80, 23)
        Me.ButtonXTopMost.TabIndex = 2
        Me.ButtonXTopMost.Text = "Keep on top"
        '
        'ButtonXForward
        '
        Me.ButtonXForward.Dock = System.Windows.Forms.DockStyle.Left
        Me.ButtonXForward.Enabled = False
        Me.ButtonXForward.Location = New System.Drawing.Point(62, 2)
        Me.ButtonXForward.Name = "ButtonXForward"
        Me.ButtonXForward.Size = New System.Drawing.Size(60, 23)
        Me.ButtonXForward.TabIndex = 1
        Me.ButtonXForward.Text = "Forward"
        '
        'ButtonXBack
        '
        Me.ButtonXBack.Dock = System.Windows.Forms.DockStyle.Left
        Me.ButtonXBack.Enabled = False
        Me.ButtonXBack.Location = New System.Drawing.Point(2, 2)
        Me.ButtonXBack.Name = "ButtonXBack"
        Me.ButtonXBack.Size = New System.Drawing.Size(60, 23)
        Me.ButtonXBack.TabIndex = 0
        Me.ButtonXBack.Text = "Back"
        '
        '_htmlHelpControl
        '
        Me._htmlHelpControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me._htmlHelpControl.Location = New System.Drawing.Point(234, 27)
        Me._htmlHelpControl.MinimumSize = New System.Drawing.Size(20, 20)
        Me._htmlHelpControl.Name = "_htmlHelpControl"
        Me._htmlHelpControl.Size = New System.Drawing.Size(416, 423)
        Me._htmlHelpControl.TabIndex = 3
        '
        'TextBoxPlain
        '
        Me.TextBoxPlain.BackColor = System.Drawing.SystemColors.Window
        Me.TextBoxPlain.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TextBoxPlain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TextBoxPlain.Location = New System.Drawing.Point(234, 27)
        Me.TextBoxPlain.Name = "TextBoxPlain"
        Me.TextBoxPlain.ReadOnly = True
        Me.TextBoxPlain.Size = New System.Drawing.Size(416, 423)
        Me.TextBoxPlain.TabIndex = 4
        Me.TextBoxPlain.Visible = False
        '
        'WebHelp
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me._htmlHelpControl)
        Me.Controls.Add(Me.TextBoxPlain)
        Me.Controls.Add(Me.PanelToolbar)
        Me.Controls.Add(Me.ExpandableSplitter1)
        Me.Controls.Add(Me.PanelTree)
        Me.Name = "WebHelp"
        Me.Size = New System.Drawing.Size(650, 450)
        Me.PanelTree.ResumeLayout(False)
        Me.PanelToolbar.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PanelTree As System.Windows.Forms.Panel
    Friend WithEvents TreeViewTopics As System.Windows.Forms.TreeView
    Friend WithEvents TextBoxXSearch As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents ExpandableSplitter1 As DevComponents.DotNetBar.ExpandableSplitter
    Friend WithEvents PanelToolbar As System.Windows.Forms.Panel
    Friend WithEvents ButtonXTopMost As DevComponents.DotNetBar.ButtonX
    Friend WithEvents ButtonXForward As DevComponents.DotNetBar.ButtonX
    Friend WithEvents ButtonXBack As DevComponents.DotNetBar.ButtonX
    Friend WithEvents _htmlHelpControl As System.Windows.Forms.WebBrowser
    Friend WithEvents TextBoxPlain As System.Windows.Forms.RichTextBox

End Class
