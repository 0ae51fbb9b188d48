Imports DevComponents.AdvTree
Imports DevComponents.DotNetBar.Rendering
Partial Class UserControlSystemExplorer
    Inherits System.Windows.Forms.UserControl

    Friend WithEvents ContextMenuStripTask As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ExecuteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents AddNewToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EditInEditorToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DeleteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator11 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents PropertyToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BarMain As DevComponents.DotNetBar.Bar
    Friend WithEvents ButtonItemConfiguration As DevComponents.DotNetBar.ButtonItem
    Private WithEvents imageList1 As System.Windows.Forms.ImageList
    Friend WithEvents ButtonItemRun As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents OpenFileDialogsScript As System.Windows.Forms.OpenFileDialog
    Friend WithEvents ContextMenuStripTree As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents DataGridViewXTask As System.Windows.Forms.DataGridView
    Friend WithEvents AddCurrentScriptToolStripMenuItemToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents InsertSelectScripttToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents InsertCmdletFragmentToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents PropertyGridMain As PSP.ReadOnlyPropertyGrid
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents ExpandableSplitter1 As DevComponents.DotNetBar.ExpandableSplitter
    Friend WithEvents ExpandableSplitter2 As DevComponents.DotNetBar.ExpandableSplitter
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents ExpandablePanel1 As DevComponents.DotNetBar.ExpandablePanel
    Friend WithEvents ExpandablePanel2 As DevComponents.DotNetBar.ExpandablePanel
    Friend WithEvents ButtonItemStopBatchRun As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents WriteToXMLToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ReadFromXMLToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RefreshToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents ColumnIcon As System.Windows.Forms.DataGridViewImageColumn
    Friend WithEvents colName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColDescription As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colGUID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colScript As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents FolderGUID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents AdvTreeObject As DevComponents.AdvTree.AdvTree
    Friend WithEvents Node4 As DevComponents.AdvTree.Node
    Friend WithEvents Node5 As DevComponents.AdvTree.Node
    Friend WithEvents Node6 As DevComponents.AdvTree.Node
    Friend WithEvents ElementStyle1 As DevComponents.DotNetBar.ElementStyle
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ConfigurationToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripButtonHelp As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents TimerTooltip As System.Windows.Forms.Timer

    Friend WithEvents CheckAllNodeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ClearAllNodeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

    Private WithEvents f2 As treeTooltip
End Class
