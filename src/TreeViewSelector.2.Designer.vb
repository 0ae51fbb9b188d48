Option Explicit On
Option Strict On
Partial Class TreeViewSelector
    Inherits System.Windows.Forms.UserControl

    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents EditToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DeleteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExecuteLocalToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AddNewToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TreeView1 As PSP.FFTV
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ContainerToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents ToolStripSeparator16 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents RenameToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator11 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ExpandToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TimerTooltip As System.Windows.Forms.Timer
    Friend WithEvents EmbedScriptToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CopyToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CutToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PasteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents CurrentConsoleLineToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CurrentScriptToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CopyToConsoleToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CopyToEditorToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EditSeparator As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents EditInEditorToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MergeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ScriptFromFileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents UpdateFromConsoleToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CheckInToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStrip1 As DevComponents.DotNetBar.Bar
    Friend WithEvents ToolStripButton1 As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ToolStripButton4 As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ToolStripButton6 As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ToolStripButton7 As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ToolStripMenuItemDownloadCommunityScript As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripButton8 As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ToolStripButton2 As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents SubmitScriptToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStrip2 As DevComponents.DotNetBar.Bar
    Friend WithEvents ToolStripTextBox1 As DevComponents.DotNetBar.TextBoxItem
End Class
