Option Explicit On
Option Infer Off

Imports DevComponents.DotNetBar, DevComponents.Editors, DevComponents.Tree
Imports PSP.ST.Components
Imports DevComponents.DotNetBar.Controls
Imports PSP.Utilities.PSPUtilities
Imports PSP.ST.Schedule
Imports System.Threading
Imports PSP.Utilities
Imports DevComponents.Editors.PropertyGrid
Imports DevComponents.Editors.PropertyGrid.Controls

Partial Class PSPlusApp
    Inherits Office2007RibbonForm


    Friend WithEvents ButtonItemWelcomeWizard As ButtonItem
    Friend WithEvents LabelStatus As LabelItem
    Friend WithEvents DockContainerItemConsoleM As DockContainerItem
    Friend WithEvents DockContainerItem6 As DockContainerItem
    Friend WithEvents BarConsoleM As Bar
    Friend WithEvents PanelDockContainerConsoleM As PanelDockContainer
    Friend WithEvents DockContainerItem7 As DockContainerItem
    Friend WithEvents RibbonBarFindReplace As RibbonBar
    Friend WithEvents ItemContainerF1 As ItemContainer
    Friend WithEvents ButtonItemFind As ButtonItem
    Friend WithEvents PanelDockContainer5 As PanelDockContainer
    Friend WithEvents UserControlSnippets As UserControlSnippets
    Friend WithEvents DockContainerItem8 As DockContainerItem
    Friend WithEvents ButtonItemNewSnippets As ButtonItem
    Friend WithEvents ContextMenuStripTab As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents SaveToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CloseToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents NewToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ButtonItemFormat As ButtonItem
    Friend WithEvents ButtonItemTabtoSpace As ButtonItem
    Friend WithEvents ButtonItemSavetoLibrary As ButtonItem
    Friend WithEvents ButtonItemSavetoFile As ButtonItem
    Friend WithEvents CloseAllButThisAndTheConsoleToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

    Friend WithEvents CloseAllExceptForConsoleToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents RibbonPanel2 As DevComponents.DotNetBar.RibbonPanel
    Friend WithEvents RibbonBarNetwork As DevComponents.DotNetBar.RibbonBar
    Friend WithEvents RibbonBarCommunity As DevComponents.DotNetBar.RibbonBar
    Friend WithEvents RibbonTabItemCollaborate As DevComponents.DotNetBar.RibbonTabItem
    Friend WithEvents RibbonBarEmail As DevComponents.DotNetBar.RibbonBar
    Friend WithEvents ButtonItemPublishScript As ButtonItem
    Friend WithEvents ButtonItemDownloadScript As ButtonItem
    Friend WithEvents ButtonItemGetScripts As ButtonItem
    Friend WithEvents ButtonItemSubmitScript As ButtonItem
    Friend WithEvents ButtonItemEmailScript As ButtonItem
    Friend WithEvents PanelDockContainerWeb As PanelDockContainer
    Friend WithEvents DockContainerItemWeb As DockContainerItem
    Friend WithEvents WebHelp1 As WebHelp
    Friend WithEvents ItemContainer24 As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents ButtonItemOpenTemplates As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents RibbonBarEditor As DevComponents.DotNetBar.RibbonBar
    Friend WithEvents ButtonItemFont As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents FontDialog1 As System.Windows.Forms.FontDialog
    Friend WithEvents PanelDockContainer6 As DevComponents.DotNetBar.PanelDockContainer
    Friend WithEvents QuickClickLibrary As QuickClickLibrary
    Friend WithEvents DockContainerItem9 As DockContainerItem
    Friend WithEvents SliderItemOpacity As SliderItem
    Friend WithEvents ItemContainer7 As ItemContainer
    Friend WithEvents ButtonItemOptions As ButtonItem
    Friend WithEvents ButtonItemSaveAll As ButtonItem
    Friend WithEvents SaveAllToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PanelConsoleM As System.Windows.Forms.Panel
    Friend WithEvents TimerSetFocus As System.Windows.Forms.Timer
    Private WithEvents ButtonItemConsole As DevComponents.DotNetBar.CheckBoxItem
    Friend WithEvents FullFilenameToClipboardToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents PanelDockContainer3 As DevComponents.DotNetBar.PanelDockContainer
    Friend WithEvents DockContainerItem4 As DevComponents.DotNetBar.DockContainerItem
End Class
