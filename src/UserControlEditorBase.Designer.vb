Imports ActiproSoftware.SyntaxEditor

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
 Partial Public Class UserControlEditorBase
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
        Dim Document1 As ActiproSoftware.SyntaxEditor.Document = New ActiproSoftware.SyntaxEditor.Document
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(UserControlEditorBase))
        Me.SyntaxEditorMain = New ActiproSoftware.SyntaxEditor.SyntaxEditor
        Me.ImageListMemberList = New System.Windows.Forms.ImageList(Me.components)
        Me.FontDialog1 = New System.Windows.Forms.FontDialog
        Me.SuperTooltip1 = New DevComponents.DotNetBar.SuperTooltip
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.OpenFileDialog = New System.Windows.Forms.OpenFileDialog
        Me.PanelExitInput = New System.Windows.Forms.Panel
        Me.LabelExitInput = New System.Windows.Forms.Label
        Me.ButtonExitInput = New System.Windows.Forms.Button
        Me.TimerFocusEditor = New System.Windows.Forms.Timer(Me.components)
        Me.TimerSnippetInserted = New System.Windows.Forms.Timer(Me.components)
        Me.ContextMenuStripBase = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.CopyToolStripMenuItemBase = New System.Windows.Forms.ToolStripMenuItem
        Me.CutToolStripMenuItemBase = New System.Windows.Forms.ToolStripMenuItem
        Me.PasteToolStripMenuItemBase = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparatorbase1 = New System.Windows.Forms.ToolStripSeparator
        Me.RunToolStripMenuItemBase = New System.Windows.Forms.ToolStripMenuItem
        Me.PanelExitInput.SuspendLayout()
        Me.ContextMenuStripBase.SuspendLayout()
        Me.SuspendLayout()
        '
        'SyntaxEditorMain
        '
        Me.SyntaxEditorMain.AllowDrop = True
        Me.SyntaxEditorMain.BracketHighlightingInclusive = True
        Me.SyntaxEditorMain.BracketHighlightingVisible = True
        Me.SyntaxEditorMain.CurrentLineHighlightingVisible = True
        Me.SyntaxEditorMain.Dock = System.Windows.Forms.DockStyle.Fill
        Document1.LineModificationMarkingEnabled = True
        Me.SyntaxEditorMain.Document = Document1
        Me.SyntaxEditorMain.Font = New System.Drawing.Font("Courier New", 11.25!)
        Me.SyntaxEditorMain.LineNumberMarginFont = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SyntaxEditorMain.LineNumberMarginVisible = True
        Me.SyntaxEditorMain.Location = New System.Drawing.Point(0, 0)
        Me.SyntaxEditorMain.MinimumDisplayLineHeight = 6
        Me.SyntaxEditorMain.Name = "SyntaxEditorMain"
        Me.SyntaxEditorMain.Size = New System.Drawing.Size(560, 328)
        Me.SyntaxEditorMain.TabIndex = 1
        '
        'ImageListMemberList
        '
        Me.ImageListMemberList.ImageStream = CType(resources.GetObject("ImageListMemberList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageListMemberList.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageListMemberList.Images.SetKeyName(0, "script")
        Me.ImageListMemberList.Images.SetKeyName(1, "default")
        Me.ImageListMemberList.Images.SetKeyName(2, "warn")
        Me.ImageListMemberList.Images.SetKeyName(3, "edit")
        Me.ImageListMemberList.Images.SetKeyName(4, "snippetfile")
        Me.ImageListMemberList.Images.SetKeyName(5, "warning")
        Me.ImageListMemberList.Images.SetKeyName(6, "error")
        '
        'SuperTooltip1
        '
        Me.SuperTooltip1.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        '
        'OpenFileDialog
        '
        Me.OpenFileDialog.FileName = "OpenFileDialog1"
        '
        'PanelExitInput
        '
        Me.PanelExitInput.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PanelExitInput.BackColor = System.Drawing.Color.White
        Me.PanelExitInput.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelExitInput.Controls.Add(Me.LabelExitInput)
        Me.PanelExitInput.Controls.Add(Me.ButtonExitInput)
        Me.PanelExitInput.Location = New System.Drawing.Point(206, 152)
        Me.PanelExitInput.Name = "PanelExitInput"
        Me.PanelExitInput.Size = New System.Drawing.Size(148, 25)
        Me.PanelExitInput.TabIndex = 14
        Me.PanelExitInput.Visible = False
        '
        'LabelExitInput
        '
        Me.LabelExitInput.AutoSize = True
        Me.LabelExitInput.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.LabelExitInput.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.LabelExitInput.Location = New System.Drawing.Point(29, 5)
        Me.LabelExitInput.Name = "LabelExitInput"
        Me.LabelExitInput.Size = New System.Drawing.Size(106, 13)
        Me.LabelExitInput.TabIndex = 0
        Me.LabelExitInput.Text = "Exit Field Input Mode"
        '
        'ButtonExitInput
        '
        Me.ButtonExitInput.Image = CType(resources.GetObject("ButtonExitInput.Image"), System.Drawing.Image)
        Me.ButtonExitInput.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.ButtonExitInput.Location = New System.Drawing.Point(3, 0)
        Me.ButtonExitInput.Name = "ButtonExitInput"
        Me.ButtonExitInput.Size = New System.Drawing.Size(24, 23)
        Me.ButtonExitInput.TabIndex = 12
        Me.ButtonExitInput.UseVisualStyleBackColor = True
        '
        'ContextMenuStripBase
        '
        Me.ContextMenuStripBase.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CopyToolStripMenuItemBase, Me.CutToolStripMenuItemBase, Me.PasteToolStripMenuItemBase, Me.ToolStripSeparatorbase1, Me.RunToolStripMenuItemBase})
        Me.ContextMenuStripBase.Name = "ContextMenuStrip1"
        Me.ContextMenuStripBase.Size = New System.Drawing.Size(153, 120)
        '
        'CopyToolStripMenuItemBase
        '
        Me.CopyToolStripMenuItemBase.Image = CType(resources.GetObject("CopyToolStripMenuItemBase.Image"), System.Drawing.Image)
        Me.CopyToolStripMenuItemBase.Name = "CopyToolStripMenuItemBase"
        Me.CopyToolStripMenuItemBase.Size = New System.Drawing.Size(152, 22)
        Me.CopyToolStripMenuItemBase.Text = "Copy"
        '
        'CutToolStripMenuItemBase
        '
        Me.CutToolStripMenuItemBase.Image = CType(resources.GetObject("CutToolStripMenuItemBase.Image"), System.Drawing.Image)
        Me.CutToolStripMenuItemBase.Name = "CutToolStripMenuItemBase"
        Me.CutToolStripMenuItemBase.Size = New System.Drawing.Size(152, 22)
        Me.CutToolStripMenuItemBase.Text = "Cut"
        '
        'PasteToolStripMenuItemBase
        '
        Me.PasteToolStripMenuItemBase.Image = CType(resources.GetObject("PasteToolStripMenuItemBase.Image"), System.Drawing.Image)
        Me.PasteToolStripMenuItemBase.Name = "PasteToolStripMenuItemBase"
        Me.PasteToolStripMenuItemBase.Size = New System.Drawing.Size(152, 22)
        Me.PasteToolStripMenuItemBase.Text = "Paste"
        '
        'ToolStripSeparatorbase1
        '
        Me.ToolStripSeparatorbase1.Name = "ToolStripSeparatorbase1"
        Me.ToolStripSeparatorbase1.Size = New System.Drawing.Size(149, 6)
        '
        'RunToolStripMenuItemBase
        '
        Me.RunToolStripMenuItemBase.Image = CType(resources.GetObject("RunToolStripMenuItemBase.Image"), System.Drawing.Image)
        Me.RunToolStripMenuItemBase.Name = "RunToolStripMenuItemBase"
        Me.RunToolStripMenuItemBase.Size = New System.Drawing.Size(152, 22)
        Me.RunToolStripMenuItemBase.Text = "Print"
        '
        'UserControlEditorBase
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.PanelExitInput)
        Me.Controls.Add(Me.SyntaxEditorMain)
        Me.Name = "UserControlEditorBase"
        Me.Size = New System.Drawing.Size(560, 328)
        Me.PanelExitInput.ResumeLayout(False)
        Me.PanelExitInput.PerformLayout()
        Me.ContextMenuStripBase.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents SyntaxEditorMain As ActiproSoftware.SyntaxEditor.SyntaxEditor
    Public WithEvents ImageListMemberList As System.Windows.Forms.ImageList
    Public WithEvents FontDialog1 As System.Windows.Forms.FontDialog
    Public WithEvents SuperTooltip1 As DevComponents.DotNetBar.SuperTooltip
    Public WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Public WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents OpenFileDialog As System.Windows.Forms.OpenFileDialog
    Public WithEvents PanelExitInput As System.Windows.Forms.Panel
    Public WithEvents LabelExitInput As System.Windows.Forms.Label
    Public WithEvents ButtonExitInput As System.Windows.Forms.Button
    Public WithEvents TimerFocusEditor As System.Windows.Forms.Timer
    Public WithEvents TimerSnippetInserted As System.Windows.Forms.Timer
    Friend WithEvents ContextMenuStripBase As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents CopyToolStripMenuItemBase As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CutToolStripMenuItemBase As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PasteToolStripMenuItemBase As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparatorbase1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents RunToolStripMenuItemBase As System.Windows.Forms.ToolStripMenuItem
End Class
