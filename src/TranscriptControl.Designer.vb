<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TranscriptControl
    Inherits System.Windows.Forms.UserControl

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(TranscriptControl))
        Me.ListViewEx1 = New DevComponents.DotNetBar.Controls.ListViewEx()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.RemoveToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RestoreRemovedToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemDeleteAllHistory = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.CopyToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExecuteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LoadInEditorToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.FilterIdenticalCommandsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FilterCommandsWithErrorsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.LabelCaption = New DevComponents.DotNetBar.LabelX()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'ListViewEx1
        '
        Me.ListViewEx1.Border.Class = "ListViewBorder"
        Me.ListViewEx1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ListViewEx1.FullRowSelect = True
        Me.ListViewEx1.Location = New System.Drawing.Point(0, 17)
        Me.ListViewEx1.Name = "ListViewEx1"
        Me.ListViewEx1.ShowItemToolTips = True
        Me.ListViewEx1.Size = New System.Drawing.Size(349, 475)
        Me.ListViewEx1.TabIndex = 8
        Me.ListViewEx1.UseCompatibleStateImageBehavior = False
        Me.ListViewEx1.View = System.Windows.Forms.View.Details
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.RemoveToolStripMenuItem, Me.RestoreRemovedToolStripMenuItem, Me.ToolStripMenuItemDeleteAllHistory, Me.ToolStripSeparator1, Me.CopyToolStripMenuItem, Me.ExecuteToolStripMenuItem, Me.LoadInEditorToolStripMenuItem, Me.ToolStripSeparator2, Me.FilterIdenticalCommandsToolStripMenuItem, Me.FilterCommandsWithErrorsToolStripMenuItem})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(220, 192)
        '
        'RemoveToolStripMenuItem
        '
        Me.RemoveToolStripMenuItem.Image = CType(resources.GetObject("RemoveToolStripMenuItem.Image"), System.Drawing.Image)
        Me.RemoveToolStripMenuItem.Name = "RemoveToolStripMenuItem"
        Me.RemoveToolStripMenuItem.Size = New System.Drawing.Size(219, 22)
        Me.RemoveToolStripMenuItem.Text = "Remove"
        '
        'RestoreRemovedToolStripMenuItem
        '
        Me.RestoreRemovedToolStripMenuItem.Name = "RestoreRemovedToolStripMenuItem"
        Me.RestoreRemovedToolStripMenuItem.Size = New System.Drawing.Size(219, 22)
        Me.RestoreRemovedToolStripMenuItem.Text = "Restore Removed"
        '
        'ToolStripMenuItemDeleteAllHistory
        '
        Me.ToolStripMenuItemDeleteAllHistory.Name = "ToolStripMenuItemDeleteAllHistory"
        Me.ToolStripMenuItemDeleteAllHistory.Size = New System.Drawing.Size(219, 22)
        Me.ToolStripMenuItemDeleteAllHistory.Text = "Clear all"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(216, 6)
        '
        'CopyToolStripMenuItem
        '
        Me.CopyToolStripMenuItem.Image = CType(resources.GetObject("CopyToolStripMenuItem.Image"), System.Drawing.Image)
        Me.CopyToolStripMenuItem.Name = "CopyToolStripMenuItem"
        Me.CopyToolStripMenuItem.Size = New System.Drawing.Size(219, 22)
        Me.CopyToolStripMenuItem.Text = "Copy"
        '
        'ExecuteToolStripMenuItem
        '
        Me.ExecuteToolStripMenuItem.Image = CType(resources.GetObject("ExecuteToolStripMenuItem.Image"), System.Drawing.Image)
        Me.ExecuteToolStripMenuItem.Name = "ExecuteToolStripMenuItem"
        Me.ExecuteToolStripMenuItem.Size = New System.Drawing.Size(219, 22)
        Me.ExecuteToolStripMenuItem.Text = "Execute"
        '
        'LoadInEditorToolStripMenuItem
        '
        Me.LoadInEditorToolStripMenuItem.Image = CType(resources.GetObject("LoadInEditorToolStripMenuItem.Image"), System.Drawing.Image)
        Me.LoadInEditorToolStripMenuItem.Name = "LoadInEditorToolStripMenuItem"
        Me.LoadInEditorToolStripMenuItem.Size = New System.Drawing.Size(219, 22)
        Me.LoadInEditorToolStripMenuItem.Text = "Load in Editor"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(216, 6)
        '
        'FilterIdenticalCommandsToolStripMenuItem
        '
        Me.FilterIdenticalCommandsToolStripMenuItem.Name = "FilterIdenticalCommandsToolStripMenuItem"
        Me.FilterIdenticalCommandsToolStripMenuItem.Size = New System.Drawing.Size(219, 22)
        Me.FilterIdenticalCommandsToolStripMenuItem.Text = "Filter Identical Commands"
        '
        'FilterCommandsWithErrorsToolStripMenuItem
        '
        Me.FilterCommandsWithErrorsToolStripMenuItem.Name = "FilterCommandsWithErrorsToolStripMenuItem"
        Me.FilterCommandsWithErrorsToolStripMenuItem.Size = New System.Drawing.Size(219, 22)
        Me.FilterCommandsWithErrorsToolStripMenuItem.Text = "Filter Commands with Errors"
        '
        'LabelCaption
        '
        Me.LabelCaption.Dock = System.Windows.Forms.DockStyle.Top
        Me.LabelCaption.Location = New System.Drawing.Point(0, 0)
        Me.LabelCaption.Name = "LabelCaption"
        Me.LabelCaption.Size = New System.Drawing.Size(349, 17)
        Me.LabelCaption.TabIndex = 9
        Me.LabelCaption.Text = "Local System"
        Me.LabelCaption.Visible = False
        '
        'TranscriptControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.ListViewEx1)
        Me.Controls.Add(Me.LabelCaption)
        Me.DoubleBuffered = True
        Me.Name = "TranscriptControl"
        Me.Size = New System.Drawing.Size(349, 492)
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ListViewEx1 As DevComponents.DotNetBar.Controls.ListViewEx

    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents RemoveToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CopyToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExecuteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LoadInEditorToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RestoreRemovedToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents FilterIdenticalCommandsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FilterCommandsWithErrorsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents ToolStripMenuItemDeleteAllHistory As ToolStripMenuItem
    Friend WithEvents LabelCaption As DevComponents.DotNetBar.LabelX
End Class
