Imports System.Windows.Forms

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FolderView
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FolderView))
        Me.TreeView1 = New System.Windows.Forms.TreeView
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.ContextMenuFolder = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.InsertSnippetToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator
        Me.menuRename = New System.Windows.Forms.ToolStripMenuItem
        Me.NewFolderToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.NewSnippetsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.DeleteFolderToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.EditSnippetsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.DeleteSnippetsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.RefreshToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.TimerTooltip = New System.Windows.Forms.Timer(Me.components)
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog
        Me.ContextMenuFolder.SuspendLayout()
        Me.SuspendLayout()
        '
        'TreeView1
        '
        Me.TreeView1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreeView1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TreeView1.FullRowSelect = True
        Me.TreeView1.HideSelection = False
        Me.TreeView1.ImageIndex = 0
        Me.TreeView1.ImageList = Me.ImageList1
        Me.TreeView1.Location = New System.Drawing.Point(0, 0)
        Me.TreeView1.Name = "TreeView1"
        Me.TreeView1.SelectedImageIndex = 0
        Me.TreeView1.Size = New System.Drawing.Size(289, 336)
        Me.TreeView1.TabIndex = 0
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "closed")
        Me.ImageList1.Images.SetKeyName(1, "open")
        Me.ImageList1.Images.SetKeyName(2, "text_marked.ico")
        '
        'ContextMenuFolder
        '
        Me.ContextMenuFolder.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.InsertSnippetToolStripMenuItem, Me.ToolStripMenuItem1, Me.menuRename, Me.NewFolderToolStripMenuItem, Me.NewSnippetsToolStripMenuItem, Me.DeleteFolderToolStripMenuItem, Me.EditSnippetsToolStripMenuItem, Me.DeleteSnippetsToolStripMenuItem, Me.ToolStripSeparator2, Me.RefreshToolStripMenuItem})
        Me.ContextMenuFolder.Name = "ContextMenuFolder"
        Me.ContextMenuFolder.Size = New System.Drawing.Size(175, 192)
        '
        'InsertSnippetToolStripMenuItem
        '
        Me.InsertSnippetToolStripMenuItem.Enabled = False
        Me.InsertSnippetToolStripMenuItem.Name = "InsertSnippetToolStripMenuItem"
        Me.InsertSnippetToolStripMenuItem.Size = New System.Drawing.Size(174, 22)
        Me.InsertSnippetToolStripMenuItem.Text = "Insert Snippet"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(171, 6)
        '
        'menuRename
        '
        Me.menuRename.Name = "menuRename"
        Me.menuRename.ShortcutKeys = System.Windows.Forms.Keys.F2
        Me.menuRename.Size = New System.Drawing.Size(174, 22)
        Me.menuRename.Text = "Rename"
        '
        'NewFolderToolStripMenuItem
        '
        Me.NewFolderToolStripMenuItem.Image = CType(resources.GetObject("NewFolderToolStripMenuItem.Image"), System.Drawing.Image)
        Me.NewFolderToolStripMenuItem.Name = "NewFolderToolStripMenuItem"
        Me.NewFolderToolStripMenuItem.Size = New System.Drawing.Size(174, 22)
        Me.NewFolderToolStripMenuItem.Text = "New Folder"
        '
        'NewSnippetsToolStripMenuItem
        '
        Me.NewSnippetsToolStripMenuItem.Image = Global.PSP.My.Resources.Resources.text_marked
        Me.NewSnippetsToolStripMenuItem.Name = "NewSnippetsToolStripMenuItem"
        Me.NewSnippetsToolStripMenuItem.Size = New System.Drawing.Size(174, 22)
        Me.NewSnippetsToolStripMenuItem.Text = "New Snippet"
        '
        'DeleteFolderToolStripMenuItem
        '
        Me.DeleteFolderToolStripMenuItem.Image = CType(resources.GetObject("DeleteFolderToolStripMenuItem.Image"), System.Drawing.Image)
        Me.DeleteFolderToolStripMenuItem.Name = "DeleteFolderToolStripMenuItem"
        Me.DeleteFolderToolStripMenuItem.Size = New System.Drawing.Size(174, 22)
        Me.DeleteFolderToolStripMenuItem.Text = "Delete Folder"
        '
        'EditSnippetsToolStripMenuItem
        '
        Me.EditSnippetsToolStripMenuItem.Image = Global.PSP.My.Resources.Resources.text_marked
        Me.EditSnippetsToolStripMenuItem.Name = "EditSnippetsToolStripMenuItem"
        Me.EditSnippetsToolStripMenuItem.Size = New System.Drawing.Size(174, 22)
        Me.EditSnippetsToolStripMenuItem.Text = "Edit Snippet"
        '
        'DeleteSnippetsToolStripMenuItem
        '
        Me.DeleteSnippetsToolStripMenuItem.Image = Global.PSP.My.Resources.Resources.text_marked
        Me.DeleteSnippetsToolStripMenuItem.Name = "DeleteSnippetsToolStripMenuItem"
        Me.DeleteSnippetsToolStripMenuItem.ShortcutKeyDisplayString = Global.PSP.My.Resources.Messages.txtTrial3
        Me.DeleteSnippetsToolStripMenuItem.ShortcutKeys = System.Windows.Forms.Keys.Delete
        Me.DeleteSnippetsToolStripMenuItem.Size = New System.Drawing.Size(174, 22)
        Me.DeleteSnippetsToolStripMenuItem.Text = "Delete Snippet"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(171, 6)
        '
        'RefreshToolStripMenuItem
        '
        Me.RefreshToolStripMenuItem.Name = "RefreshToolStripMenuItem"
        Me.RefreshToolStripMenuItem.Size = New System.Drawing.Size(174, 22)
        Me.RefreshToolStripMenuItem.Text = "Refresh"
        '
        'TimerTooltip
        '
        '
        'FolderView
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.TreeView1)
        Me.Name = "FolderView"
        Me.Size = New System.Drawing.Size(289, 336)
        Me.ContextMenuFolder.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TreeView1 As System.Windows.Forms.TreeView
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents ContextMenuFolder As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents NewFolderToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents menuRename As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents DeleteFolderToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents NewSnippetsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DeleteSnippetsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EditSnippetsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents InsertSnippetToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RefreshToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TimerTooltip As System.Windows.Forms.Timer
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog

End Class
