'Layout of the main window: creates, names and places the parts that the other PSPlusApp files declare.
Partial Class PSPlusApp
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

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.PlusHost1 = New PSP.PlusHost(Me.components)
        Me.DotNetBarManager1 = New DevComponents.DotNetBar.DotNetBarManager(Me.components)
        Me.DockSite4 = New DevComponents.DotNetBar.DockSite()
        Me.DockSite1 = New DevComponents.DotNetBar.DockSite()
        Me.DockSite2 = New DevComponents.DotNetBar.DockSite()
        Me.DockSite3 = New DevComponents.DotNetBar.DockSite()
        Me.DockSite5 = New DevComponents.DotNetBar.DockSite()
        Me.DockSite6 = New DevComponents.DotNetBar.DockSite()
        Me.DockSite7 = New DevComponents.DotNetBar.DockSite()
        Me.DockSite8 = New DevComponents.DotNetBar.DockSite()
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
        Me.BarVariables = New DevComponents.DotNetBar.Bar()
        Me.DockContainerItem2 = New DevComponents.DotNetBar.DockContainerItem()
        Me.PanelDockContainer2 = New DevComponents.DotNetBar.PanelDockContainer()
        Me.DockContainerItem3 = New DevComponents.DotNetBar.DockContainerItem()
        Me.UserControlVar = New PSP.VarControl()
        Me.consolesizeTimer = New System.Windows.Forms.Timer(Me.components)
        Me.SuperTooltip1 = New DevComponents.DotNetBar.SuperTooltip(Me.components)
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ImageListIntellisense = New System.Windows.Forms.ImageList(Me.components)
        Me.TimerRefreshSizeNativeApp = New System.Windows.Forms.Timer(Me.components)
        Me.QatCustomizeItem1 = New DevComponents.DotNetBar.QatCustomizeItem()
        Me.TimerPrintScreen = New System.Windows.Forms.Timer(Me.components)
        Me.CtrlCTimer = New System.Windows.Forms.Timer(Me.components)
        Me.TimerFocusInlineEditor = New System.Windows.Forms.Timer(Me.components)
        Me.TimerHostReady = New System.Windows.Forms.Timer(Me.components)
        Me.ct = New PSP.ST.Components.ConsoleControl()
        Me.ToolStripButton1 = New System.Windows.Forms.ToolStripButton()
        Me.BackgroundWorker1 = New System.ComponentModel.BackgroundWorker()
        Me.PanelDockContainer1 = New DevComponents.DotNetBar.PanelDockContainer()
        Me.DockContainerItem1 = New DevComponents.DotNetBar.DockContainerItem()
        Me.UserControlCommandHistory = New PSP.TranscriptControl()
        Me.BackgroundWorkerInitISense = New System.ComponentModel.BackgroundWorker()
        Me.TimerWS = New System.Windows.Forms.Timer(Me.components)
        Me.BarSolutionTree = New DevComponents.DotNetBar.Bar()
        Me.PanelDockContainer4 = New DevComponents.DotNetBar.PanelDockContainer()
        Me.DockContainerItem5 = New DevComponents.DotNetBar.DockContainerItem()
        Me.UserControlRemote = New PSP.UserControlRemote()
        Me.ButtonItemRunElevated = New DevComponents.DotNetBar.ButtonItem()
        Me.BarMainApp = New PSP.UserControlBar()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.PanelDockContainerConsole = New DevComponents.DotNetBar.PanelDockContainer()
        Me.PanelDockContainerGettingStarted = New DevComponents.DotNetBar.PanelDockContainer()
        Me.DockContainerItemGettingStarted = New DevComponents.DotNetBar.DockContainerItem()
        Me.DockContainerItemConsole = New DevComponents.DotNetBar.DockContainerItem()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.LabelPosition = New DevComponents.DotNetBar.LabelItem()
        Me.TimerAutoSave = New System.Windows.Forms.Timer(Me.components)
        Me.DockContainerError = New DevComponents.DotNetBar.DockContainerItem()
        Me.ItemContainer15 = New DevComponents.DotNetBar.ItemContainer()
        Me.ButtonItemOptionsMain = New DevComponents.DotNetBar.ButtonItem()
        Me.ButtonItemExit = New DevComponents.DotNetBar.ButtonItem()
        Me.ButtonItemSaveFile = New DevComponents.DotNetBar.ButtonItem()
        Me.ButtonItemSaveAs = New DevComponents.DotNetBar.ButtonItem()
        Me.ButtonItemCut = New DevComponents.DotNetBar.ButtonItem()
        Me.ItemContainer16 = New DevComponents.DotNetBar.ItemContainer()
        Me.ButtonItemStopExecution = New DevComponents.DotNetBar.ButtonItem()
        Me.buttonChangeStyle = New DevComponents.DotNetBar.ButtonItem()
        Me.ButtonStyleOffice2010Blue = New DevComponents.DotNetBar.ButtonItem()
        Me.ButtonStyleOffice2010Server = New DevComponents.DotNetBar.ButtonItem()
        Me.ButtonStyleOffice2010Black = New DevComponents.DotNetBar.ButtonItem()
        Me.ButtonStyleWindow7 = New DevComponents.DotNetBar.ButtonItem()
        Me.buttonStyleOffice2007Blue = New DevComponents.DotNetBar.ButtonItem()
        Me.buttonStyleOffice2007Black = New DevComponents.DotNetBar.ButtonItem()
        Me.buttonStyleOffice2007Silver = New DevComponents.DotNetBar.ButtonItem()
        Me.buttonVistaGlass = New DevComponents.DotNetBar.ButtonItem()
        Me.buttonStyleCustom = New DevComponents.DotNetBar.ColorPickerDropDown()
        Me.StyleManager1 = New DevComponents.DotNetBar.StyleManager(Me.components)
        Me.AppCommandTheme = New DevComponents.DotNetBar.Command(Me.components)
        Me.ItemContainer4 = New DevComponents.DotNetBar.ItemContainer()
        Me.ItemContainer17 = New DevComponents.DotNetBar.ItemContainer()
        Me.ItemContainer18 = New DevComponents.DotNetBar.ItemContainer()
        Me.labelItemRecentDoc = New DevComponents.DotNetBar.LabelItem()
        Me.ItemContainer19 = New DevComponents.DotNetBar.ItemContainer()
        Me.ButtonItemClear = New DevComponents.DotNetBar.ButtonItem()
        Me.QItemContainer21 = New DevComponents.DotNetBar.ItemContainer()
        Me.QItemContainer20 = New DevComponents.DotNetBar.ItemContainer()
        Me.QItemContainer13 = New DevComponents.DotNetBar.ItemContainer()
        Me.ButDoc1 = New DevComponents.DotNetBar.ButtonItem()
        Me.ButDoc2 = New DevComponents.DotNetBar.ButtonItem()
        Me.ButDoc3 = New DevComponents.DotNetBar.ButtonItem()
        Me.ButDoc4 = New DevComponents.DotNetBar.ButtonItem()
        Me.ButDoc5 = New DevComponents.DotNetBar.ButtonItem()
        Me.ButDoc6 = New DevComponents.DotNetBar.ButtonItem()
        Me.ButDoc7 = New DevComponents.DotNetBar.ButtonItem()
        Me.ButDoc8 = New DevComponents.DotNetBar.ButtonItem()
        Me.ButDoc9 = New DevComponents.DotNetBar.ButtonItem()
        Me.ButDoc10 = New DevComponents.DotNetBar.ButtonItem()
        Me.ButDoc11 = New DevComponents.DotNetBar.ButtonItem()
        Me.ItemContainer21 = New DevComponents.DotNetBar.ItemContainer()
        Me.lockbut1 = New DevComponents.DotNetBar.ButtonItem()
        Me.lockbut2 = New DevComponents.DotNetBar.ButtonItem()
        Me.lockbut3 = New DevComponents.DotNetBar.ButtonItem()
        Me.lockBut4 = New DevComponents.DotNetBar.ButtonItem()
        Me.lockBut5 = New DevComponents.DotNetBar.ButtonItem()
        Me.ReloadFromDiskToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RibbonControlPSP = New DevComponents.DotNetBar.RibbonControl()
        Me.Office2007StartButton1 = New DevComponents.DotNetBar.Office2007StartButton()
        Me.ItemContainer1 = New DevComponents.DotNetBar.ItemContainer()
        Me.ItemContainer2 = New DevComponents.DotNetBar.ItemContainer()
        Me.ItemContainer3 = New DevComponents.DotNetBar.ItemContainer()
        Me.ButtonItemOpen = New DevComponents.DotNetBar.ButtonItem()
        Me.ButtonItemNew = New DevComponents.DotNetBar.ButtonItem()
        Me.ButtonItemNewPSMain = New DevComponents.DotNetBar.ButtonItem()
        Me.ButtonItemNewPSM = New DevComponents.DotNetBar.ButtonItem()
        Me.ButtonItemPSDNew = New DevComponents.DotNetBar.ButtonItem()
        Me.ButtonItemNewXMLMain = New DevComponents.DotNetBar.ButtonItem()
        Me.ButtonItemNewHTMLMain = New DevComponents.DotNetBar.ButtonItem()
        Me.ButtonItemNewVBSMain = New DevComponents.DotNetBar.ButtonItem()
        Me.ButtonItemNewBatchMain = New DevComponents.DotNetBar.ButtonItem()
        Me.ButtonItemNewPlainTextMain = New DevComponents.DotNetBar.ButtonItem()
        Me.ButtonItemNewVBMain = New DevComponents.DotNetBar.ButtonItem()
        Me.ButtonItemNewCMain = New DevComponents.DotNetBar.ButtonItem()
        Me.RibbonPanel1 = New DevComponents.DotNetBar.RibbonPanel()
        Me.RibbonTabItemHome = New DevComponents.DotNetBar.RibbonTabItem()
        Me.RibbonPanel3 = New DevComponents.DotNetBar.RibbonPanel()
        Me.RibbonTabItemView = New DevComponents.DotNetBar.RibbonTabItem()
        Me.ButtonItemStartHelp = New DevComponents.DotNetBar.ButtonItem()
        Me.ButtonItemClose = New DevComponents.DotNetBar.ButtonItem()
        Me.RibbonBarClipboard = New DevComponents.DotNetBar.RibbonBar()
        Me.ButtonItemQuickEdit = New DevComponents.DotNetBar.ButtonItem()
        Me.ButtonItemQuickEditOnce = New DevComponents.DotNetBar.ButtonItem()
        Me.ButtonItemPaste = New DevComponents.DotNetBar.ButtonItem()
        Me.ButtonItemCopy = New DevComponents.DotNetBar.ButtonItem()
        Me.ItemContainer5 = New DevComponents.DotNetBar.ItemContainer()
        Me.RibbonBarManage = New DevComponents.DotNetBar.RibbonBar()
        Me.ButtonItemProfiles = New DevComponents.DotNetBar.ButtonItem()
        Me.ButtonItemSnapIns = New DevComponents.DotNetBar.ButtonItem()
        Me.ButtonItemModules = New DevComponents.DotNetBar.ButtonItem()
        Me.RibbonBarConsole = New DevComponents.DotNetBar.RibbonBar()
        Me.ButtonItemClearScreen = New DevComponents.DotNetBar.ButtonItem()
        Me.ButtonItemLogSession = New DevComponents.DotNetBar.ButtonItem()
        Me.RibbonBarMode = New DevComponents.DotNetBar.RibbonBar()
        Me.ButtonItemMinimode = New DevComponents.DotNetBar.ButtonItem()
        Me.ButtonItemSaveBuffer = New DevComponents.DotNetBar.ButtonItem()
        Me.ButtonItemRestoreBuffer = New DevComponents.DotNetBar.ButtonItem()
        Me.ButtonItemBufferResize = New DevComponents.DotNetBar.ButtonItem()
        Me.ItemContainer6 = New DevComponents.DotNetBar.ItemContainer()
        Me.BarStatus = New DevComponents.DotNetBar.Bar()
        Me.LabelItemPrivilegesWarning = New DevComponents.DotNetBar.LabelItem()
        Me.LabelItemStatus = New DevComponents.DotNetBar.LabelItem()
        Me.ButtonItemConsoleSetting = New DevComponents.DotNetBar.ButtonItem()
        Me.ButtonItemCursorSetting = New DevComponents.DotNetBar.ButtonItem()
        Me.ButtonItemAddfonts = New DevComponents.DotNetBar.ButtonItem()
        Me.ContextMenuStripTray = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ShowFullUIToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ButtonItemScreenshot = New DevComponents.DotNetBar.ButtonItem()
        Me.lockBut6 = New DevComponents.DotNetBar.ButtonItem()
        Me.lockBut7 = New DevComponents.DotNetBar.ButtonItem()
        Me.LockBut8 = New DevComponents.DotNetBar.ButtonItem()
        Me.LockBut9 = New DevComponents.DotNetBar.ButtonItem()
        Me.LockBut10 = New DevComponents.DotNetBar.ButtonItem()
        Me.LockBut11 = New DevComponents.DotNetBar.ButtonItem()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.RibbonBarShowHide = New DevComponents.DotNetBar.RibbonBar()
        Me.RibbonBarPSPreferences = New DevComponents.DotNetBar.RibbonBar()
        Me.ItemContainer9 = New DevComponents.DotNetBar.ItemContainer()
        Me.ButtonItemPrefConfirm = New DevComponents.DotNetBar.ButtonItem()
        Me.LabelItemC = New DevComponents.DotNetBar.LabelItem()
        Me.ButtonItemC1 = New DevComponents.DotNetBar.ButtonItem()
        Me.ButtonItemC2 = New DevComponents.DotNetBar.ButtonItem()
        Me.ButtonItemC3 = New DevComponents.DotNetBar.ButtonItem()
        Me.ButtonItemC4 = New DevComponents.DotNetBar.ButtonItem()
        Me.ButtonItemPrefError = New DevComponents.DotNetBar.ButtonItem()
        Me.LabelItemE = New DevComponents.DotNetBar.LabelItem()
        Me.ButtonItemE1 = New DevComponents.DotNetBar.ButtonItem()
        Me.ButtonItemE2 = New DevComponents.DotNetBar.ButtonItem()
        Me.ButtonItemE3 = New DevComponents.DotNetBar.ButtonItem()
        Me.ButtonItemE4 = New DevComponents.DotNetBar.ButtonItem()
        Me.ButtonItemPrefWarning = New DevComponents.DotNetBar.ButtonItem()
        Me.LabelItemW = New DevComponents.DotNetBar.LabelItem()
        Me.ButtonItemW1 = New DevComponents.DotNetBar.ButtonItem()
        Me.ButtonItemW2 = New DevComponents.DotNetBar.ButtonItem()
        Me.ButtonItemW3 = New DevComponents.DotNetBar.ButtonItem()
        Me.ButtonItemW4 = New DevComponents.DotNetBar.ButtonItem()
        Me.ItemContainer11 = New DevComponents.DotNetBar.ItemContainer()
        Me.ButtonItemPrefProgress = New DevComponents.DotNetBar.ButtonItem()
        Me.LabelItemP = New DevComponents.DotNetBar.LabelItem()
        Me.ButtonItemP1 = New DevComponents.DotNetBar.ButtonItem()
        Me.ButtonItemP2 = New DevComponents.DotNetBar.ButtonItem()
        Me.ButtonItemP3 = New DevComponents.DotNetBar.ButtonItem()
        Me.ButtonItemP4 = New DevComponents.DotNetBar.ButtonItem()
        Me.ButtonItemPrefVerbose = New DevComponents.DotNetBar.ButtonItem()
        Me.LabelItemV = New DevComponents.DotNetBar.LabelItem()
        Me.ButtonItemV1 = New DevComponents.DotNetBar.ButtonItem()
        Me.ButtonItemV2 = New DevComponents.DotNetBar.ButtonItem()
        Me.ButtonItemV3 = New DevComponents.DotNetBar.ButtonItem()
        Me.ButtonItemV4 = New DevComponents.DotNetBar.ButtonItem()
        Me.ButtonItemPrefDebug = New DevComponents.DotNetBar.ButtonItem()
        Me.LabelItemD = New DevComponents.DotNetBar.LabelItem()
        Me.ButtonItemD1 = New DevComponents.DotNetBar.ButtonItem()
        Me.ButtonItemD2 = New DevComponents.DotNetBar.ButtonItem()
        Me.ButtonItemD3 = New DevComponents.DotNetBar.ButtonItem()
        Me.ButtonItemD4 = New DevComponents.DotNetBar.ButtonItem()
        Me.ItemContainer20 = New DevComponents.DotNetBar.ItemContainer()
        Me.ButtonItemStartPage = New DevComponents.DotNetBar.CheckBoxItem()
        Me.Button_MainMenu_Print = New DevComponents.DotNetBar.ButtonItem()
        Me.Button_PrintMenu_Print = New DevComponents.DotNetBar.ButtonItem()
        Me.Button_PrintMenu_QuickPrint = New DevComponents.DotNetBar.ButtonItem()
        Me.Button_PrintMenu_PrintPreview = New DevComponents.DotNetBar.ButtonItem()
        Me.ButtonItemWelcomeWizard = New DevComponents.DotNetBar.ButtonItem()
        Me.LabelStatus = New DevComponents.DotNetBar.LabelItem()
        Me.DockContainerItemConsoleM = New DevComponents.DotNetBar.DockContainerItem()
        Me.DockContainerItem6 = New DevComponents.DotNetBar.DockContainerItem()
        Me.BarConsoleM = New DevComponents.DotNetBar.Bar()
        Me.PanelDockContainerConsoleM = New DevComponents.DotNetBar.PanelDockContainer()
        Me.DockContainerItem7 = New DevComponents.DotNetBar.DockContainerItem()
        Me.RibbonBarFindReplace = New DevComponents.DotNetBar.RibbonBar()
        Me.ItemContainerF1 = New DevComponents.DotNetBar.ItemContainer()
        Me.ButtonItemFind = New DevComponents.DotNetBar.ButtonItem()
        Me.PanelDockContainer5 = New DevComponents.DotNetBar.PanelDockContainer()
        Me.UserControlSnippets = New PSP.UserControlSnippets()
        Me.DockContainerItem8 = New DevComponents.DotNetBar.DockContainerItem()
        Me.ButtonItemNewSnippets = New DevComponents.DotNetBar.ButtonItem()
        Me.ContextMenuStripTab = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.SaveToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CloseToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.NewToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ButtonItemFormat = New DevComponents.DotNetBar.ButtonItem()
        Me.ButtonItemTabtoSpace = New DevComponents.DotNetBar.ButtonItem()
        Me.ButtonItemSavetoLibrary = New DevComponents.DotNetBar.ButtonItem()
        Me.ButtonItemSavetoFile = New DevComponents.DotNetBar.ButtonItem()
        Me.CloseAllButThisAndTheConsoleToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CloseAllExceptForConsoleToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator()
        Me.RibbonPanel2 = New DevComponents.DotNetBar.RibbonPanel()
        Me.RibbonBarNetwork = New DevComponents.DotNetBar.RibbonBar()
        Me.RibbonBarCommunity = New DevComponents.DotNetBar.RibbonBar()
        Me.RibbonTabItemCollaborate = New DevComponents.DotNetBar.RibbonTabItem()
        Me.RibbonBarEmail = New DevComponents.DotNetBar.RibbonBar()
        Me.ButtonItemPublishScript = New DevComponents.DotNetBar.ButtonItem()
        Me.ButtonItemDownloadScript = New DevComponents.DotNetBar.ButtonItem()
        Me.ButtonItemGetScripts = New DevComponents.DotNetBar.ButtonItem()
        Me.ButtonItemSubmitScript = New DevComponents.DotNetBar.ButtonItem()
        Me.ButtonItemEmailScript = New DevComponents.DotNetBar.ButtonItem()
        Me.PanelDockContainerWeb = New DevComponents.DotNetBar.PanelDockContainer()
        Me.DockContainerItemWeb = New DevComponents.DotNetBar.DockContainerItem()
        Me.WebHelp1 = New PSP.WebHelp()
        Me.ItemContainer24 = New DevComponents.DotNetBar.ItemContainer()
        Me.ButtonItemOpenTemplates = New DevComponents.DotNetBar.ButtonItem()
        Me.RibbonBarEditor = New DevComponents.DotNetBar.RibbonBar()
        Me.ButtonItemFont = New DevComponents.DotNetBar.ButtonItem()
        Me.FontDialog1 = New System.Windows.Forms.FontDialog()
        Me.PanelDockContainer6 = New DevComponents.DotNetBar.PanelDockContainer()
        Me.QuickClickLibrary = New PSP.QuickClickLibrary()
        Me.DockContainerItem9 = New DevComponents.DotNetBar.DockContainerItem()
        Me.SliderItemOpacity = New DevComponents.DotNetBar.SliderItem()
        Me.ItemContainer7 = New DevComponents.DotNetBar.ItemContainer()
        Me.ButtonItemOptions = New DevComponents.DotNetBar.ButtonItem()
        Me.ButtonItemSaveAll = New DevComponents.DotNetBar.ButtonItem()
        Me.SaveAllToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PanelConsoleM = New System.Windows.Forms.Panel()
        Me.TimerSetFocus = New System.Windows.Forms.Timer(Me.components)
        Me.ButtonItemConsole = New DevComponents.DotNetBar.CheckBoxItem()
        Me.FullFilenameToClipboardToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.PanelDockContainer3 = New DevComponents.DotNetBar.PanelDockContainer()
        Me.DockContainerItem4 = New DevComponents.DotNetBar.DockContainerItem()
        Me.UserControlFileSCC1 = New SCCSourceControl.UserControlFileSCC()
        Me.RibbonBarUtilities = New DevComponents.DotNetBar.RibbonBar()
        Me.ButtonItemPublishToModule = New DevComponents.DotNetBar.ButtonItem()
        Me.ItemContainer10 = New DevComponents.DotNetBar.ItemContainer()
        Me.ButtonItemReplace = New DevComponents.DotNetBar.ButtonItem()
        Me.ButtonItemFindInFiles = New DevComponents.DotNetBar.ButtonItem()
        Me.PanelDockContainer7 = New DevComponents.DotNetBar.PanelDockContainer()
        Me.UserControlFindResults1 = New PSP.UserControlFindResults()
        Me.DockContainerItem10 = New DevComponents.DotNetBar.DockContainerItem()
        Me.PanelDockContainer8 = New DevComponents.DotNetBar.PanelDockContainer()
        Me.DockContainerItem11 = New DevComponents.DotNetBar.DockContainerItem()
        Me.SystemExplorer = New PSP.SystemExplorer()
        Me.RibbonBarLayoutPerferences = New DevComponents.DotNetBar.RibbonBar()
        Me.ButtonItemBasicLayout = New DevComponents.DotNetBar.ButtonItem()
        Me.ButtonItemAdvanceLayout = New DevComponents.DotNetBar.ButtonItem()
        Me.TimerResetfocus = New System.Windows.Forms.Timer(Me.components)
        Me.ImageListSQL = New System.Windows.Forms.ImageList(Me.components)
        Me.ButtonItemNewSQLMain = New DevComponents.DotNetBar.ButtonItem()
        Me.ButtonItemMelretroAD = New DevComponents.DotNetBar.ButtonItem()
        Me.PlusHost2 = New PSP.PlusHost(Me.components)
        Me.TableLayoutPanelMelretro = New System.Windows.Forms.TableLayoutPanel()
        Me.PictureBoxMelretro = New System.Windows.Forms.PictureBox()
        Me.ButtonItemCustomLayout = New DevComponents.DotNetBar.ButtonItem()
        Me.LabelItem1 = New DevComponents.DotNetBar.LabelItem()
        Me.ButtonItemBookmarksView = New DevComponents.DotNetBar.ButtonItem()
        Me.ButtonItemBreakpointsView = New DevComponents.DotNetBar.ButtonItem()
        Me.ButtonItemCallStackView = New DevComponents.DotNetBar.ButtonItem()
        Me.ButtonItemSnippetsView = New DevComponents.DotNetBar.ButtonItem()
        Me.ButtonItemHistoryView = New DevComponents.DotNetBar.ButtonItem()
        Me.ButtonItemFindResultsView = New DevComponents.DotNetBar.ButtonItem()
        Me.ButtonItemLibraryView = New DevComponents.DotNetBar.ButtonItem()
        Me.ButtonItemRemotingView = New DevComponents.DotNetBar.ButtonItem()
        Me.ButtonItemSourceControlView = New DevComponents.DotNetBar.ButtonItem()
        Me.ButtonItemSystemExplorerView = New DevComponents.DotNetBar.ButtonItem()
        Me.ButtonItemVariablesView = New DevComponents.DotNetBar.ButtonItem()
        Me.RibbonBarEdit = New DevComponents.DotNetBar.RibbonBar()
        Me.ButtonItemUndo = New DevComponents.DotNetBar.ButtonItem()
        Me.ButtonItemRedo = New DevComponents.DotNetBar.ButtonItem()
        Me.RibbonBarTab = New DevComponents.DotNetBar.RibbonBar()
        Me.ButtonItemTabLeft = New DevComponents.DotNetBar.ButtonItem()
        Me.ButtonItemTabRight = New DevComponents.DotNetBar.ButtonItem()
        Me.ButtonItemTabClose = New DevComponents.DotNetBar.ButtonItem()
        Me.ButtonItemShowConsole = New DevComponents.DotNetBar.ButtonItem()
        Me.RibbonBarViewUtil = New DevComponents.DotNetBar.RibbonBar()
        Me.PanelDockContainer11 = New DevComponents.DotNetBar.PanelDockContainer()
        Me.UserControlBookmark1 = New PSP.UserControlBookmark()
        Me.PanelDockContainer9 = New DevComponents.DotNetBar.PanelDockContainer()
        Me.UserControlCallStack1 = New PSP.UserControlCallStack()
        Me.PanelDockContainer10 = New DevComponents.DotNetBar.PanelDockContainer()
        Me.UserControlBreakpoint1 = New PSP.UserControlBreakpoint()
        Me.DockContainerItem12 = New DevComponents.DotNetBar.DockContainerItem()
        Me.DockContainerItem13 = New DevComponents.DotNetBar.DockContainerItem()
        Me.DockContainerItem14 = New DevComponents.DotNetBar.DockContainerItem()
        Me.ButtonItemCloneParams = New DevComponents.DotNetBar.ButtonItem()
        Me.ButtonItemRegExEval = New DevComponents.DotNetBar.ButtonItem()
        Me.ButtonItemNewGUID = New DevComponents.DotNetBar.ButtonItem()
        Me.OpenContainingFolderToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SuspendLayout()
        '
        'ButtonItemOpen
        '
        Me.ButtonItemOpen.Image = My.Resources.folder_open
        Me.ButtonItemOpen.Name = "ButtonItemOpen"
        Me.ButtonItemOpen.Text = "&Open..."
        '
        'ButtonItemOpenTemplates
        '
        Me.ButtonItemOpenTemplates.Image = My.Resources.folder_into
        Me.ButtonItemOpenTemplates.Name = "ButtonItemOpenTemplates"
        Me.ButtonItemOpenTemplates.Text = "Open &Template..."
        '
        'ButtonItemSaveFile
        '
        Me.ButtonItemSaveFile.Image = My.Resources.save
        Me.ButtonItemSaveFile.Name = "ButtonItemSaveFile"
        Me.ButtonItemSaveFile.Text = "&Save"
        '
        'ButtonItemSavetoFile
        '
        Me.ButtonItemSavetoFile.Image = My.Resources.disk_blue
        Me.ButtonItemSavetoFile.Name = "ButtonItemSavetoFile"
        Me.ButtonItemSavetoFile.Text = "Save to &File..."
        '
        'ButtonItemSavetoLibrary
        '
        Me.ButtonItemSavetoLibrary.Image = My.Resources.disk_blue_window
        Me.ButtonItemSavetoLibrary.Name = "ButtonItemSavetoLibrary"
        Me.ButtonItemSavetoLibrary.Text = "Save to &Library"
        '
        'ButtonItemSaveAll
        '
        Me.ButtonItemSaveAll.Image = My.Resources.disks
        Me.ButtonItemSaveAll.Name = "ButtonItemSaveAll"
        Me.ButtonItemSaveAll.Text = "Save A&ll"
        '
        'Button_PrintMenu_Print
        '
        Me.Button_PrintMenu_Print.Image = My.Resources.printer
        Me.Button_PrintMenu_Print.Name = "Button_PrintMenu_Print"
        Me.Button_PrintMenu_Print.Text = "&Print..."
        '
        'Button_PrintMenu_QuickPrint
        '
        Me.Button_PrintMenu_QuickPrint.Image = My.Resources.printer_ok
        Me.Button_PrintMenu_QuickPrint.Name = "Button_PrintMenu_QuickPrint"
        Me.Button_PrintMenu_QuickPrint.Text = "&Quick Print"
        '
        'Button_PrintMenu_PrintPreview
        '
        Me.Button_PrintMenu_PrintPreview.Image = My.Resources.printer_view
        Me.Button_PrintMenu_PrintPreview.Name = "Button_PrintMenu_PrintPreview"
        Me.Button_PrintMenu_PrintPreview.Text = "Print Pre&view"
        '
        'ButtonItemClose
        '
        Me.ButtonItemClose.Image = My.Resources.delete
        Me.ButtonItemClose.Name = "ButtonItemClose"
        Me.ButtonItemClose.Text = "&Close"
        '
        'ButtonItemWelcomeWizard
        '
        Me.ButtonItemWelcomeWizard.Image = My.Resources.WizardIcon
        Me.ButtonItemWelcomeWizard.Name = "ButtonItemWelcomeWizard"
        Me.ButtonItemWelcomeWizard.Text = "&Welcome Wizard..."
        '
        'labelItemRecentDoc
        '
        Me.labelItemRecentDoc.Name = "labelItemRecentDoc"
        Me.labelItemRecentDoc.Text = "Recent Documents"
        '
        'ButtonItemClear
        '
        Me.ButtonItemClear.Name = "ButtonItemClear"
        Me.ButtonItemClear.Text = "Clear"
        '
        'ButtonItemOptionsMain
        '
        Me.ButtonItemOptionsMain.Image = My.Resources.options
        Me.ButtonItemOptionsMain.Name = "ButtonItemOptionsMain"
        Me.ButtonItemOptionsMain.Text = "Options"
        '
        'ButtonItemExit
        '
        Me.ButtonItemExit.Image = My.Resources._exit
        Me.ButtonItemExit.Name = "ButtonItemExit"
        Me.ButtonItemExit.Text = "E&xit"
        '
        'ButtonItemPaste
        '
        Me.ButtonItemPaste.Image = My.Resources.paste_32
        Me.ButtonItemPaste.Name = "ButtonItemPaste"
        Me.ButtonItemPaste.Text = "Paste"
        '
        'ButtonItemCut
        '
        Me.ButtonItemCut.Image = My.Resources.cut
        Me.ButtonItemCut.Name = "ButtonItemCut"
        Me.ButtonItemCut.Text = "Cut"
        '
        'ButtonItemCopy
        '
        Me.ButtonItemCopy.Image = My.Resources.copy
        Me.ButtonItemCopy.Name = "ButtonItemCopy"
        Me.ButtonItemCopy.Text = "Copy"
        '
        'ButtonItemQuickEdit
        '
        Me.ButtonItemQuickEdit.Image = My.Resources.quickedit
        Me.ButtonItemQuickEdit.Name = "ButtonItemQuickEdit"
        Me.ButtonItemQuickEdit.Text = "Quick Edit"
        '
        'ButtonItemQuickEditOnce
        '
        Me.ButtonItemQuickEditOnce.Image = My.Resources._1clickedit
        Me.ButtonItemQuickEditOnce.Name = "ButtonItemQuickEditOnce"
        Me.ButtonItemQuickEditOnce.Text = "Quick Edit Once"
        '
        'ButtonItemScreenshot
        '
        Me.ButtonItemScreenshot.Image = My.Resources.screenshot
        Me.ButtonItemScreenshot.Name = "ButtonItemScreenshot"
        Me.ButtonItemScreenshot.Text = "Screenshot"
        '
        'ButtonItemUndo
        '
        Me.ButtonItemUndo.Image = My.Resources.undo
        Me.ButtonItemUndo.Name = "ButtonItemUndo"
        Me.ButtonItemUndo.Text = "Undo"
        '
        'ButtonItemRedo
        '
        Me.ButtonItemRedo.Image = My.Resources.redo
        Me.ButtonItemRedo.Name = "ButtonItemRedo"
        Me.ButtonItemRedo.Text = "Redo"
        '
        'ButtonItemFind
        '
        Me.ButtonItemFind.Image = My.Resources.find
        Me.ButtonItemFind.Name = "ButtonItemFind"
        Me.ButtonItemFind.Text = "Find"
        '
        'ButtonItemReplace
        '
        Me.ButtonItemReplace.Image = My.Resources.replace2
        Me.ButtonItemReplace.Name = "ButtonItemReplace"
        Me.ButtonItemReplace.Text = "Replace"
        '
        'ButtonItemFindInFiles
        '
        Me.ButtonItemFindInFiles.Image = My.Resources.find1
        Me.ButtonItemFindInFiles.Name = "ButtonItemFindInFiles"
        Me.ButtonItemFindInFiles.Text = "Find in Files"
        '
        'ButtonItemFormat
        '
        Me.ButtonItemFormat.Image = My.Resources.text_code_colored
        Me.ButtonItemFormat.Name = "ButtonItemFormat"
        Me.ButtonItemFormat.Text = "Format"
        '
        'ButtonItemTabtoSpace
        '
        Me.ButtonItemTabtoSpace.Image = My.Resources.tabexpand
        Me.ButtonItemTabtoSpace.Name = "ButtonItemTabtoSpace"
        Me.ButtonItemTabtoSpace.Text = "Tabs to Spaces"
        '
        'ButtonItemFont
        '
        Me.ButtonItemFont.Image = My.Resources.font
        Me.ButtonItemFont.Name = "ButtonItemFont"
        Me.ButtonItemFont.Text = "Font..."
        '
        'ButtonItemShowConsole
        '
        Me.ButtonItemShowConsole.Image = My.Resources.console
        Me.ButtonItemShowConsole.Name = "ButtonItemShowConsole"
        Me.ButtonItemShowConsole.Text = "Console"
        '
        'ButtonItemTabLeft
        '
        Me.ButtonItemTabLeft.Image = My.Resources.nav_left_green
        Me.ButtonItemTabLeft.Name = "ButtonItemTabLeft"
        Me.ButtonItemTabLeft.Text = "Previous Tab"
        '
        'ButtonItemTabRight
        '
        Me.ButtonItemTabRight.Image = My.Resources.nav_right_green
        Me.ButtonItemTabRight.Name = "ButtonItemTabRight"
        Me.ButtonItemTabRight.Text = "Next Tab"
        '
        'ButtonItemTabClose
        '
        Me.ButtonItemTabClose.Image = My.Resources.delete
        Me.ButtonItemTabClose.Name = "ButtonItemTabClose"
        Me.ButtonItemTabClose.Text = "Close Tab"
        '
        'ButtonItemClearScreen
        '
        Me.ButtonItemClearScreen.Image = My.Resources.Eraser_32
        Me.ButtonItemClearScreen.Name = "ButtonItemClearScreen"
        Me.ButtonItemClearScreen.Text = "Clear Screen"
        '
        'ButtonItemLogSession
        '
        Me.ButtonItemLogSession.Image = My.Resources.log_session
        Me.ButtonItemLogSession.Name = "ButtonItemLogSession"
        Me.ButtonItemLogSession.Text = "Log Session"
        '
        'ButtonItemStopExecution
        '
        Me.ButtonItemStopExecution.Enabled = False
        Me.ButtonItemStopExecution.Image = My.Resources.stop_32
        Me.ButtonItemStopExecution.Name = "ButtonItemStopExecution"
        Me.ButtonItemStopExecution.Text = "Stop"
        '
        'ButtonItemConsoleSetting
        '
        Me.ButtonItemConsoleSetting.Image = My.Resources.properties
        Me.ButtonItemConsoleSetting.Name = "ButtonItemConsoleSetting"
        Me.ButtonItemConsoleSetting.Text = "Console Settings"
        '
        'ButtonItemCursorSetting
        '
        Me.ButtonItemCursorSetting.Image = My.Resources.cursorsize
        Me.ButtonItemCursorSetting.Name = "ButtonItemCursorSetting"
        Me.ButtonItemCursorSetting.Text = "Cursor"
        '
        'ButtonItemAddfonts
        '
        Me.ButtonItemAddfonts.Image = My.Resources.fontLarger
        Me.ButtonItemAddfonts.Name = "ButtonItemAddfonts"
        Me.ButtonItemAddfonts.Text = "Add Fonts"
        '
        'ButtonItemMinimode
        '
        Me.ButtonItemMinimode.Image = My.Resources.Minimize
        Me.ButtonItemMinimode.Name = "ButtonItemMinimode"
        Me.ButtonItemMinimode.Text = "Mini Mode"
        '
        'ButtonItemSaveBuffer
        '
        Me.ButtonItemSaveBuffer.Image = My.Resources.savetobuffer
        Me.ButtonItemSaveBuffer.Name = "ButtonItemSaveBuffer"
        Me.ButtonItemSaveBuffer.Text = "Save Buffer"
        '
        'ButtonItemRestoreBuffer
        '
        Me.ButtonItemRestoreBuffer.Enabled = False
        Me.ButtonItemRestoreBuffer.Image = My.Resources.restorefrombuffer
        Me.ButtonItemRestoreBuffer.Name = "ButtonItemRestoreBuffer"
        Me.ButtonItemRestoreBuffer.Text = "Restore Buffer"
        '
        'ButtonItemBufferResize
        '
        Me.ButtonItemBufferResize.Image = My.Resources.autosize
        Me.ButtonItemBufferResize.Name = "ButtonItemBufferResize"
        Me.ButtonItemBufferResize.Text = "Shrink to Fit"
        '
        'ButtonItemProfiles
        '
        Me.ButtonItemProfiles.Enabled = False
        Me.ButtonItemProfiles.Image = My.Resources.user3_32
        Me.ButtonItemProfiles.Name = "ButtonItemProfiles"
        Me.ButtonItemProfiles.Text = "Profiles"
        '
        'ButtonItemSnapIns
        '
        Me.ButtonItemSnapIns.Image = My.Resources.package
        Me.ButtonItemSnapIns.Name = "ButtonItemSnapIns"
        Me.ButtonItemSnapIns.Text = "Snap-Ins"
        '
        'ButtonItemModules
        '
        Me.ButtonItemModules.Image = My.Resources.package_new
        Me.ButtonItemModules.Name = "ButtonItemModules"
        Me.ButtonItemModules.Text = "Modules"
        '
        'ButtonItemOptions
        '
        Me.ButtonItemOptions.Image = My.Resources.options_32
        Me.ButtonItemOptions.Name = "ButtonItemOptions"
        Me.ButtonItemOptions.Text = "Options"
        '
        'ButtonItemRunElevated
        '
        Me.ButtonItemRunElevated.Image = My.Resources.shield
        Me.ButtonItemRunElevated.Name = "ButtonItemRunElevated"
        Me.ButtonItemRunElevated.Text = "Run Elevated"
        '
        'ButtonItemPublishToModule
        '
        Me.ButtonItemPublishToModule.Image = My.Resources.module_new
        Me.ButtonItemPublishToModule.Name = "ButtonItemPublishToModule"
        Me.ButtonItemPublishToModule.Text = "Publish to Module"
        '
        'ButtonItemCloneParams
        '
        Me.ButtonItemCloneParams.Image = My.Resources.element_copy
        Me.ButtonItemCloneParams.Name = "ButtonItemCloneParams"
        Me.ButtonItemCloneParams.Text = "Clone Parameters"
        '
        'ButtonItemRegExEval
        '
        Me.ButtonItemRegExEval.Image = My.Resources.text_marked
        Me.ButtonItemRegExEval.Name = "ButtonItemRegExEval"
        Me.ButtonItemRegExEval.Text = "Regular Expressions"
        '
        'ButtonItemNewGUID
        '
        Me.ButtonItemNewGUID.Image = My.Resources.key1
        Me.ButtonItemNewGUID.Name = "ButtonItemNewGUID"
        Me.ButtonItemNewGUID.Text = "New GUID"
        '
        'ButtonItemBasicLayout
        '
        Me.ButtonItemBasicLayout.Image = My.Resources.window
        Me.ButtonItemBasicLayout.Name = "ButtonItemBasicLayout"
        Me.ButtonItemBasicLayout.Text = "Basic"
        '
        'ButtonItemAdvanceLayout
        '
        Me.ButtonItemAdvanceLayout.Image = My.Resources.window_split_32
        Me.ButtonItemAdvanceLayout.Name = "ButtonItemAdvanceLayout"
        Me.ButtonItemAdvanceLayout.Text = "Advanced"
        '
        'ButtonItemCustomLayout
        '
        Me.ButtonItemCustomLayout.Image = My.Resources.window_gear
        Me.ButtonItemCustomLayout.Name = "ButtonItemCustomLayout"
        Me.ButtonItemCustomLayout.Text = "Custom"
        '
        'ButtonItemGetScripts
        '
        Me.ButtonItemGetScripts.Image = My.Resources.folder_into
        Me.ButtonItemGetScripts.Name = "ButtonItemGetScripts"
        Me.ButtonItemGetScripts.Text = "Get Scripts"
        '
        'ButtonItemPublishScript
        '
        Me.ButtonItemPublishScript.Image = My.Resources.folder_out
        Me.ButtonItemPublishScript.Name = "ButtonItemPublishScript"
        Me.ButtonItemPublishScript.Text = "Publish Script"
        '
        'ButtonItemDownloadScript
        '
        Me.ButtonItemDownloadScript.Image = My.Resources.download
        Me.ButtonItemDownloadScript.Name = "ButtonItemDownloadScript"
        Me.ButtonItemDownloadScript.Text = "Download Scripts"
        '
        'ButtonItemSubmitScript
        '
        Me.ButtonItemSubmitScript.Image = My.Resources.earth_add
        Me.ButtonItemSubmitScript.Name = "ButtonItemSubmitScript"
        Me.ButtonItemSubmitScript.Text = "Submit Script"
        '
        'ButtonItemMelretroAD
        '
        Me.ButtonItemMelretroAD.Image = My.Resources.btn_GetMoreFreeToolsSmall
        Me.ButtonItemMelretroAD.Name = "ButtonItemMelretroAD"
        Me.ButtonItemMelretroAD.Text = "Free Tools"
        '
        'ButtonItemEmailScript
        '
        Me.ButtonItemEmailScript.Image = My.Resources.mail2
        Me.ButtonItemEmailScript.Name = "ButtonItemEmailScript"
        Me.ButtonItemEmailScript.Text = "Email Script"
        '
        'ButtonItemStartHelp
        '
        Me.ButtonItemStartHelp.Image = My.Resources.help2
        Me.ButtonItemStartHelp.Name = "ButtonItemStartHelp"
        Me.ButtonItemStartHelp.Text = "Learning Center"
        '
        'LabelItemStatus
        '
        Me.LabelItemStatus.Name = "LabelItemStatus"
        '
        'LabelStatus
        '
        Me.LabelStatus.Name = "LabelStatus"
        '
        'LabelPosition
        '
        Me.LabelPosition.Name = "LabelPosition"
        '
        'LabelItemPrivilegesWarning
        '
        Me.LabelItemPrivilegesWarning.Image = My.Resources.shield
        Me.LabelItemPrivilegesWarning.Name = "LabelItemPrivilegesWarning"
        Me.LabelItemPrivilegesWarning.Text = "Administrator"
        '
        'ButtonItemNewPSMain
        '
        Me.ButtonItemNewPSMain.Image = My.Resources.document_powershell_new
        Me.ButtonItemNewPSMain.Name = "ButtonItemNewPSMain"
        Me.ButtonItemNewPSMain.Text = "PowerShell Script (.ps1)"
        '
        'ButtonItemNewPSM
        '
        Me.ButtonItemNewPSM.Image = My.Resources.module_new
        Me.ButtonItemNewPSM.Name = "ButtonItemNewPSM"
        Me.ButtonItemNewPSM.Text = "PowerShell Module (.psm1)"
        '
        'ButtonItemPSDNew
        '
        Me.ButtonItemPSDNew.Image = My.Resources.psd_new
        Me.ButtonItemPSDNew.Name = "ButtonItemPSDNew"
        Me.ButtonItemPSDNew.Text = "PowerShell Module Manifest (.psd1)"
        '
        'ButtonItemNewVBSMain
        '
        Me.ButtonItemNewVBSMain.Image = My.Resources.vbsicon
        Me.ButtonItemNewVBSMain.Name = "ButtonItemNewVBSMain"
        Me.ButtonItemNewVBSMain.Text = "VBScript (.vbs)"
        '
        'ButtonItemNewBatchMain
        '
        Me.ButtonItemNewBatchMain.Image = My.Resources.batchicon
        Me.ButtonItemNewBatchMain.Name = "ButtonItemNewBatchMain"
        Me.ButtonItemNewBatchMain.Text = "Batch File (.bat)"
        '
        'ButtonItemNewPlainTextMain
        '
        Me.ButtonItemNewPlainTextMain.Image = My.Resources.document_text_new
        Me.ButtonItemNewPlainTextMain.Name = "ButtonItemNewPlainTextMain"
        Me.ButtonItemNewPlainTextMain.Text = "Text File (.txt)"
        '
        'ButtonItemNewSQLMain
        '
        Me.ButtonItemNewSQLMain.Image = My.Resources.document_tsql
        Me.ButtonItemNewSQLMain.Name = "ButtonItemNewSQLMain"
        Me.ButtonItemNewSQLMain.Text = "SQL Script (.sql)"
        '
        'ButtonItemNewXMLMain
        '
        Me.ButtonItemNewXMLMain.Image = My.Resources.document_xml_new
        Me.ButtonItemNewXMLMain.Name = "ButtonItemNewXMLMain"
        Me.ButtonItemNewXMLMain.Text = "XML File (.xml)"
        '
        'ButtonItemNewHTMLMain
        '
        Me.ButtonItemNewHTMLMain.Image = My.Resources.document_html_new
        Me.ButtonItemNewHTMLMain.Name = "ButtonItemNewHTMLMain"
        Me.ButtonItemNewHTMLMain.Text = "HTML File (.html)"
        '
        'ButtonItemNewCMain
        '
        Me.ButtonItemNewCMain.Image = My.Resources.document_c_new
        Me.ButtonItemNewCMain.Name = "ButtonItemNewCMain"
        Me.ButtonItemNewCMain.Text = "C# File (.cs)"
        '
        'ButtonItemNewVBMain
        '
        Me.ButtonItemNewVBMain.Image = My.Resources.document_vb_new
        Me.ButtonItemNewVBMain.Name = "ButtonItemNewVBMain"
        Me.ButtonItemNewVBMain.Text = "VB.NET File (.vb)"
        '
        'ButtonItemNewSnippets
        '
        Me.ButtonItemNewSnippets.Image = My.Resources.snippet
        Me.ButtonItemNewSnippets.Name = "ButtonItemNewSnippets"
        Me.ButtonItemNewSnippets.Text = "Snippet File (.snippet)"
        '
        'ButtonItemNew
        '
        Me.ButtonItemNew.Image = My.Resources.document_new
        Me.ButtonItemNew.Name = "ButtonItemNew"
        Me.ButtonItemNew.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ButtonItemNewPSMain, Me.ButtonItemNewPSM, Me.ButtonItemPSDNew, Me.ButtonItemNewVBSMain, Me.ButtonItemNewBatchMain, Me.ButtonItemNewPlainTextMain, Me.ButtonItemNewSQLMain, Me.ButtonItemNewXMLMain, Me.ButtonItemNewHTMLMain, Me.ButtonItemNewCMain, Me.ButtonItemNewVBMain, Me.ButtonItemNewSnippets})
        Me.ButtonItemNew.Text = "&New"
        '
        'ButDoc1
        '
        Me.ButDoc1.Name = "ButDoc1"
        Me.ButDoc1.Tag = ""
        '
        'ButDoc2
        '
        Me.ButDoc2.Name = "ButDoc2"
        Me.ButDoc2.Tag = ""
        '
        'ButDoc3
        '
        Me.ButDoc3.Name = "ButDoc3"
        Me.ButDoc3.Tag = ""
        '
        'ButDoc4
        '
        Me.ButDoc4.Name = "ButDoc4"
        Me.ButDoc4.Tag = ""
        '
        'ButDoc5
        '
        Me.ButDoc5.Name = "ButDoc5"
        Me.ButDoc5.Tag = ""
        '
        'ButDoc6
        '
        Me.ButDoc6.Name = "ButDoc6"
        Me.ButDoc6.Tag = ""
        '
        'ButDoc7
        '
        Me.ButDoc7.Name = "ButDoc7"
        Me.ButDoc7.Tag = ""
        '
        'ButDoc8
        '
        Me.ButDoc8.Name = "ButDoc8"
        Me.ButDoc8.Tag = ""
        '
        'ButDoc9
        '
        Me.ButDoc9.Name = "ButDoc9"
        Me.ButDoc9.Tag = ""
        '
        'ButDoc10
        '
        Me.ButDoc10.Name = "ButDoc10"
        Me.ButDoc10.Tag = ""
        '
        'ButDoc11
        '
        Me.ButDoc11.Name = "ButDoc11"
        Me.ButDoc11.Tag = ""
        '
        'lockbut1
        '
        Me.lockbut1.Name = "lockbut1"
        '
        'lockbut2
        '
        Me.lockbut2.Name = "lockbut2"
        '
        'lockbut3
        '
        Me.lockbut3.Name = "lockbut3"
        '
        'lockBut4
        '
        Me.lockBut4.Name = "lockBut4"
        '
        'lockBut5
        '
        Me.lockBut5.Name = "lockBut5"
        '
        'lockBut6
        '
        Me.lockBut6.Name = "lockBut6"
        '
        'lockBut7
        '
        Me.lockBut7.Name = "lockBut7"
        '
        'LockBut8
        '
        Me.LockBut8.Name = "LockBut8"
        '
        'LockBut9
        '
        Me.LockBut9.Name = "LockBut9"
        '
        'LockBut10
        '
        Me.LockBut10.Name = "LockBut10"
        '
        'LockBut11
        '
        Me.LockBut11.Name = "LockBut11"
        '
        'QItemContainer13
        '
        Me.QItemContainer13.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.QItemContainer13.Name = "QItemContainer13"
        Me.QItemContainer13.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ButDoc1, Me.ButDoc2, Me.ButDoc3, Me.ButDoc4, Me.ButDoc5, Me.ButDoc6, Me.ButDoc7, Me.ButDoc8, Me.ButDoc9, Me.ButDoc10, Me.ButDoc11})
        '
        'ItemContainer21
        '
        Me.ItemContainer21.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.ItemContainer21.Name = "ItemContainer21"
        Me.ItemContainer21.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.lockbut1, Me.lockbut2, Me.lockbut3, Me.lockBut4, Me.lockBut5, Me.lockBut6, Me.lockBut7, Me.LockBut8, Me.LockBut9, Me.LockBut10, Me.LockBut11})
        '
        'LabelItemC
        '
        Me.LabelItemC.Name = "LabelItemC"
        Me.LabelItemC.Text = "$ConfirmPreference"
        '
        'ButtonItemC1
        '
        Me.ButtonItemC1.Image = My.Resources.pref_high
        Me.ButtonItemC1.Name = "ButtonItemC1"
        Me.ButtonItemC1.Tag = "c;High"
        Me.ButtonItemC1.Text = "High"
        '
        'ButtonItemC2
        '
        Me.ButtonItemC2.Image = My.Resources.pref_med
        Me.ButtonItemC2.Name = "ButtonItemC2"
        Me.ButtonItemC2.Tag = "c;Medium"
        Me.ButtonItemC2.Text = "Medium"
        '
        'ButtonItemC3
        '
        Me.ButtonItemC3.Image = My.Resources.pref_low
        Me.ButtonItemC3.Name = "ButtonItemC3"
        Me.ButtonItemC3.Tag = "c;Low"
        Me.ButtonItemC3.Text = "Low"
        '
        'ButtonItemC4
        '
        Me.ButtonItemC4.Image = My.Resources.pref_none
        Me.ButtonItemC4.Name = "ButtonItemC4"
        Me.ButtonItemC4.Tag = "c;None"
        Me.ButtonItemC4.Text = "None"
        '
        'ButtonItemPrefConfirm
        '
        Me.ButtonItemPrefConfirm.Image = My.Resources.pref_confirm
        Me.ButtonItemPrefConfirm.Name = "ButtonItemPrefConfirm"
        Me.ButtonItemPrefConfirm.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.LabelItemC, Me.ButtonItemC1, Me.ButtonItemC2, Me.ButtonItemC3, Me.ButtonItemC4})
        Me.ButtonItemPrefConfirm.Text = "Confirm"
        '
        'LabelItemE
        '
        Me.LabelItemE.Name = "LabelItemE"
        Me.LabelItemE.Text = "$ErrorActionPreference"
        '
        'ButtonItemE1
        '
        Me.ButtonItemE1.Image = My.Resources.pref_stop
        Me.ButtonItemE1.Name = "ButtonItemE1"
        Me.ButtonItemE1.Tag = "e;Stop"
        Me.ButtonItemE1.Text = "Stop"
        '
        'ButtonItemE2
        '
        Me.ButtonItemE2.Image = My.Resources.pref_confirm
        Me.ButtonItemE2.Name = "ButtonItemE2"
        Me.ButtonItemE2.Tag = "e;Inquire"
        Me.ButtonItemE2.Text = "Inquire"
        '
        'ButtonItemE3
        '
        Me.ButtonItemE3.Image = My.Resources.pref_cont
        Me.ButtonItemE3.Name = "ButtonItemE3"
        Me.ButtonItemE3.Tag = "e;Continue"
        Me.ButtonItemE3.Text = "Continue"
        '
        'ButtonItemE4
        '
        Me.ButtonItemE4.Image = My.Resources.pref_contsilently
        Me.ButtonItemE4.Name = "ButtonItemE4"
        Me.ButtonItemE4.Tag = "e;SilentlyContinue"
        Me.ButtonItemE4.Text = "SilentlyContinue"
        '
        'ButtonItemPrefError
        '
        Me.ButtonItemPrefError.Image = My.Resources.pref_error
        Me.ButtonItemPrefError.Name = "ButtonItemPrefError"
        Me.ButtonItemPrefError.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.LabelItemE, Me.ButtonItemE1, Me.ButtonItemE2, Me.ButtonItemE3, Me.ButtonItemE4})
        Me.ButtonItemPrefError.Text = "Error"
        '
        'LabelItemW
        '
        Me.LabelItemW.Name = "LabelItemW"
        Me.LabelItemW.Text = "$WarningPreference"
        '
        'ButtonItemW1
        '
        Me.ButtonItemW1.Image = My.Resources.pref_stop
        Me.ButtonItemW1.Name = "ButtonItemW1"
        Me.ButtonItemW1.Tag = "w;Stop"
        Me.ButtonItemW1.Text = "Stop"
        '
        'ButtonItemW2
        '
        Me.ButtonItemW2.Image = My.Resources.pref_confirm
        Me.ButtonItemW2.Name = "ButtonItemW2"
        Me.ButtonItemW2.Tag = "w;Inquire"
        Me.ButtonItemW2.Text = "Inquire"
        '
        'ButtonItemW3
        '
        Me.ButtonItemW3.Image = My.Resources.pref_cont
        Me.ButtonItemW3.Name = "ButtonItemW3"
        Me.ButtonItemW3.Tag = "w;Continue"
        Me.ButtonItemW3.Text = "Continue"
        '
        'ButtonItemW4
        '
        Me.ButtonItemW4.Image = My.Resources.pref_contsilently
        Me.ButtonItemW4.Name = "ButtonItemW4"
        Me.ButtonItemW4.Tag = "w;SilentlyContinue"
        Me.ButtonItemW4.Text = "SilentlyContinue"
        '
        'ButtonItemPrefWarning
        '
        Me.ButtonItemPrefWarning.Image = My.Resources.pref_warning
        Me.ButtonItemPrefWarning.Name = "ButtonItemPrefWarning"
        Me.ButtonItemPrefWarning.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.LabelItemW, Me.ButtonItemW1, Me.ButtonItemW2, Me.ButtonItemW3, Me.ButtonItemW4})
        Me.ButtonItemPrefWarning.Text = "Warning"
        '
        'LabelItemP
        '
        Me.LabelItemP.Name = "LabelItemP"
        Me.LabelItemP.Text = "$ProgressPreference"
        '
        'ButtonItemP1
        '
        Me.ButtonItemP1.Image = My.Resources.pref_stop
        Me.ButtonItemP1.Name = "ButtonItemP1"
        Me.ButtonItemP1.Tag = "p;Stop"
        Me.ButtonItemP1.Text = "Stop"
        '
        'ButtonItemP2
        '
        Me.ButtonItemP2.Image = My.Resources.pref_confirm
        Me.ButtonItemP2.Name = "ButtonItemP2"
        Me.ButtonItemP2.Tag = "p;Inquire"
        Me.ButtonItemP2.Text = "Inquire"
        '
        'ButtonItemP3
        '
        Me.ButtonItemP3.Image = My.Resources.pref_cont
        Me.ButtonItemP3.Name = "ButtonItemP3"
        Me.ButtonItemP3.Tag = "p;Continue"
        Me.ButtonItemP3.Text = "Continue"
        '
        'ButtonItemP4
        '
        Me.ButtonItemP4.Image = My.Resources.pref_contsilently
        Me.ButtonItemP4.Name = "ButtonItemP4"
        Me.ButtonItemP4.Tag = "p;SilentlyContinue"
        Me.ButtonItemP4.Text = "SilentlyContinue"
        '
        'ButtonItemPrefProgress
        '
        Me.ButtonItemPrefProgress.Image = My.Resources.pref_progress
        Me.ButtonItemPrefProgress.Name = "ButtonItemPrefProgress"
        Me.ButtonItemPrefProgress.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.LabelItemP, Me.ButtonItemP1, Me.ButtonItemP2, Me.ButtonItemP3, Me.ButtonItemP4})
        Me.ButtonItemPrefProgress.Text = "Progress"
        '
        'LabelItemV
        '
        Me.LabelItemV.Name = "LabelItemV"
        Me.LabelItemV.Text = "$VerbosePreference"
        '
        'ButtonItemV1
        '
        Me.ButtonItemV1.Image = My.Resources.pref_stop
        Me.ButtonItemV1.Name = "ButtonItemV1"
        Me.ButtonItemV1.Tag = "v;Stop"
        Me.ButtonItemV1.Text = "Stop"
        '
        'ButtonItemV2
        '
        Me.ButtonItemV2.Image = My.Resources.pref_confirm
        Me.ButtonItemV2.Name = "ButtonItemV2"
        Me.ButtonItemV2.Tag = "v;Inquire"
        Me.ButtonItemV2.Text = "Inquire"
        '
        'ButtonItemV3
        '
        Me.ButtonItemV3.Image = My.Resources.pref_cont
        Me.ButtonItemV3.Name = "ButtonItemV3"
        Me.ButtonItemV3.Tag = "v;Continue"
        Me.ButtonItemV3.Text = "Continue"
        '
        'ButtonItemV4
        '
        Me.ButtonItemV4.Image = My.Resources.pref_contsilently
        Me.ButtonItemV4.Name = "ButtonItemV4"
        Me.ButtonItemV4.Tag = "v;SilentlyContinue"
        Me.ButtonItemV4.Text = "SilentlyContinue"
        '
        'ButtonItemPrefVerbose
        '
        Me.ButtonItemPrefVerbose.Image = My.Resources.pref_verbose
        Me.ButtonItemPrefVerbose.Name = "ButtonItemPrefVerbose"
        Me.ButtonItemPrefVerbose.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.LabelItemV, Me.ButtonItemV1, Me.ButtonItemV2, Me.ButtonItemV3, Me.ButtonItemV4})
        Me.ButtonItemPrefVerbose.Text = "Verbose"
        '
        'LabelItemD
        '
        Me.LabelItemD.Name = "LabelItemD"
        Me.LabelItemD.Text = "$DebugPreference"
        '
        'ButtonItemD1
        '
        Me.ButtonItemD1.Image = My.Resources.pref_stop
        Me.ButtonItemD1.Name = "ButtonItemD1"
        Me.ButtonItemD1.Tag = "d;Stop"
        Me.ButtonItemD1.Text = "Stop"
        '
        'ButtonItemD2
        '
        Me.ButtonItemD2.Image = My.Resources.pref_confirm
        Me.ButtonItemD2.Name = "ButtonItemD2"
        Me.ButtonItemD2.Tag = "d;Inquire"
        Me.ButtonItemD2.Text = "Inquire"
        '
        'ButtonItemD3
        '
        Me.ButtonItemD3.Image = My.Resources.pref_cont
        Me.ButtonItemD3.Name = "ButtonItemD3"
        Me.ButtonItemD3.Tag = "d;Continue"
        Me.ButtonItemD3.Text = "Continue"
        '
        'ButtonItemD4
        '
        Me.ButtonItemD4.Image = My.Resources.pref_contsilently
        Me.ButtonItemD4.Name = "ButtonItemD4"
        Me.ButtonItemD4.Tag = "d;SilentlyContinue"
        Me.ButtonItemD4.Text = "SilentlyContinue"
        '
        'ButtonItemPrefDebug
        '
        Me.ButtonItemPrefDebug.Image = My.Resources.pref_debug
        Me.ButtonItemPrefDebug.Name = "ButtonItemPrefDebug"
        Me.ButtonItemPrefDebug.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.LabelItemD, Me.ButtonItemD1, Me.ButtonItemD2, Me.ButtonItemD3, Me.ButtonItemD4})
        Me.ButtonItemPrefDebug.Text = "Debug"
        '
        'buttonStyleOffice2007Blue
        '
        Me.buttonStyleOffice2007Blue.AutoCheckOnClick = True
        Me.buttonStyleOffice2007Blue.Command = Me.AppCommandTheme
        Me.buttonStyleOffice2007Blue.CommandParameter = "Office2007Blue"
        Me.buttonStyleOffice2007Blue.Name = "buttonStyleOffice2007Blue"
        Me.buttonStyleOffice2007Blue.OptionGroup = "style"
        Me.buttonStyleOffice2007Blue.Text = "Office 2007 Blue"
        '
        'buttonStyleOffice2007Silver
        '
        Me.buttonStyleOffice2007Silver.AutoCheckOnClick = True
        Me.buttonStyleOffice2007Silver.Command = Me.AppCommandTheme
        Me.buttonStyleOffice2007Silver.CommandParameter = "Office2007Silver"
        Me.buttonStyleOffice2007Silver.Name = "buttonStyleOffice2007Silver"
        Me.buttonStyleOffice2007Silver.OptionGroup = "style"
        Me.buttonStyleOffice2007Silver.Text = "Office 2007 Silver"
        '
        'buttonStyleOffice2007Black
        '
        Me.buttonStyleOffice2007Black.AutoCheckOnClick = True
        Me.buttonStyleOffice2007Black.Command = Me.AppCommandTheme
        Me.buttonStyleOffice2007Black.CommandParameter = "Office2007Black"
        Me.buttonStyleOffice2007Black.Name = "buttonStyleOffice2007Black"
        Me.buttonStyleOffice2007Black.OptionGroup = "style"
        Me.buttonStyleOffice2007Black.Text = "Office 2007 Black"
        '
        'buttonVistaGlass
        '
        Me.buttonVistaGlass.AutoCheckOnClick = True
        Me.buttonVistaGlass.Command = Me.AppCommandTheme
        Me.buttonVistaGlass.CommandParameter = "Office2007VistaGlass"
        Me.buttonVistaGlass.Name = "buttonVistaGlass"
        Me.buttonVistaGlass.OptionGroup = "style"
        Me.buttonVistaGlass.Text = "Vista Glass"
        '
        'ButtonStyleOffice2010Server
        '
        Me.ButtonStyleOffice2010Server.AutoCheckOnClick = True
        Me.ButtonStyleOffice2010Server.Command = Me.AppCommandTheme
        Me.ButtonStyleOffice2010Server.CommandParameter = "Office2010Silver"
        Me.ButtonStyleOffice2010Server.Name = "ButtonStyleOffice2010Server"
        Me.ButtonStyleOffice2010Server.OptionGroup = "style"
        Me.ButtonStyleOffice2010Server.Text = "Office 2010 Silver"
        '
        'ButtonStyleOffice2010Blue
        '
        Me.ButtonStyleOffice2010Blue.AutoCheckOnClick = True
        Me.ButtonStyleOffice2010Blue.Command = Me.AppCommandTheme
        Me.ButtonStyleOffice2010Blue.CommandParameter = "Office2010Blue"
        Me.ButtonStyleOffice2010Blue.Name = "ButtonStyleOffice2010Blue"
        Me.ButtonStyleOffice2010Blue.OptionGroup = "style"
        Me.ButtonStyleOffice2010Blue.Text = "Office 2010 Blue"
        '
        'ButtonStyleOffice2010Black
        '
        Me.ButtonStyleOffice2010Black.AutoCheckOnClick = True
        Me.ButtonStyleOffice2010Black.Command = Me.AppCommandTheme
        Me.ButtonStyleOffice2010Black.CommandParameter = "Office2010Black"
        Me.ButtonStyleOffice2010Black.Name = "ButtonStyleOffice2010Black"
        Me.ButtonStyleOffice2010Black.OptionGroup = "style"
        Me.ButtonStyleOffice2010Black.Text = "Office 2010 Black"
        '
        'ButtonStyleWindow7
        '
        Me.ButtonStyleWindow7.AutoCheckOnClick = True
        Me.ButtonStyleWindow7.Command = Me.AppCommandTheme
        Me.ButtonStyleWindow7.CommandParameter = "Windows7Blue"
        Me.ButtonStyleWindow7.Name = "ButtonStyleWindow7"
        Me.ButtonStyleWindow7.OptionGroup = "style"
        Me.ButtonStyleWindow7.Text = "Windows 7"
        '
        'buttonStyleCustom
        '
        Me.buttonStyleCustom.Command = Me.AppCommandTheme
        Me.buttonStyleCustom.Name = "buttonStyleCustom"
        Me.buttonStyleCustom.Text = "Custom Color..."
        '
        'buttonChangeStyle
        '
        Me.buttonChangeStyle.Image = My.Resources.colors
        Me.buttonChangeStyle.Name = "buttonChangeStyle"
        Me.buttonChangeStyle.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.buttonStyleOffice2007Blue, Me.buttonStyleOffice2007Silver, Me.buttonStyleOffice2007Black, Me.buttonVistaGlass, Me.ButtonStyleOffice2010Server, Me.ButtonStyleOffice2010Blue, Me.ButtonStyleOffice2010Black, Me.ButtonStyleWindow7, Me.buttonStyleCustom})
        Me.buttonChangeStyle.Text = "Style"
        '
        'ButtonItemLibraryView
        '
        Me.ButtonItemLibraryView.AutoCheckOnClick = True
        Me.ButtonItemLibraryView.Name = "ButtonItemLibraryView"
        Me.ButtonItemLibraryView.Text = "Library"
        '
        'ButtonItemSystemExplorerView
        '
        Me.ButtonItemSystemExplorerView.AutoCheckOnClick = True
        Me.ButtonItemSystemExplorerView.Name = "ButtonItemSystemExplorerView"
        Me.ButtonItemSystemExplorerView.Text = "System Explorer"
        '
        'ButtonItemSnippetsView
        '
        Me.ButtonItemSnippetsView.AutoCheckOnClick = True
        Me.ButtonItemSnippetsView.Image = My.Resources.snippet
        Me.ButtonItemSnippetsView.Name = "ButtonItemSnippetsView"
        Me.ButtonItemSnippetsView.Text = "Snippets"
        '
        'ButtonItemHistoryView
        '
        Me.ButtonItemHistoryView.AutoCheckOnClick = True
        Me.ButtonItemHistoryView.Image = My.Resources.history
        Me.ButtonItemHistoryView.Name = "ButtonItemHistoryView"
        Me.ButtonItemHistoryView.Text = "History"
        '
        'ButtonItemVariablesView
        '
        Me.ButtonItemVariablesView.AutoCheckOnClick = True
        Me.ButtonItemVariablesView.Image = My.Resources.variableswindow
        Me.ButtonItemVariablesView.Name = "ButtonItemVariablesView"
        Me.ButtonItemVariablesView.Text = "Variables"
        '
        'ButtonItemRemotingView
        '
        Me.ButtonItemRemotingView.AutoCheckOnClick = True
        Me.ButtonItemRemotingView.Image = My.Resources.console_network
        Me.ButtonItemRemotingView.Name = "ButtonItemRemotingView"
        Me.ButtonItemRemotingView.Text = "Remoting"
        '
        'ButtonItemFindResultsView
        '
        Me.ButtonItemFindResultsView.AutoCheckOnClick = True
        Me.ButtonItemFindResultsView.Image = My.Resources.find
        Me.ButtonItemFindResultsView.Name = "ButtonItemFindResultsView"
        Me.ButtonItemFindResultsView.Text = "Find Results"
        '
        'ButtonItemSourceControlView
        '
        Me.ButtonItemSourceControlView.AutoCheckOnClick = True
        Me.ButtonItemSourceControlView.Image = My.Resources.historyscc
        Me.ButtonItemSourceControlView.Name = "ButtonItemSourceControlView"
        Me.ButtonItemSourceControlView.Text = "Source Control"
        '
        'ButtonItemCallStackView
        '
        Me.ButtonItemCallStackView.AutoCheckOnClick = True
        Me.ButtonItemCallStackView.Name = "ButtonItemCallStackView"
        Me.ButtonItemCallStackView.Text = "Call Stack"
        '
        'ButtonItemBreakpointsView
        '
        Me.ButtonItemBreakpointsView.AutoCheckOnClick = True
        Me.ButtonItemBreakpointsView.Image = My.Resources.breakpoint
        Me.ButtonItemBreakpointsView.Name = "ButtonItemBreakpointsView"
        Me.ButtonItemBreakpointsView.Text = "Breakpoints"
        '
        'ButtonItemBookmarksView
        '
        Me.ButtonItemBookmarksView.AutoCheckOnClick = True
        Me.ButtonItemBookmarksView.Image = My.Resources.bookmark_toogle
        Me.ButtonItemBookmarksView.Name = "ButtonItemBookmarksView"
        Me.ButtonItemBookmarksView.Text = "Bookmarks"
        '
        'ButtonItemSaveAs
        '
        Me.ButtonItemSaveAs.Image = My.Resources.save_as_32
        Me.ButtonItemSaveAs.Name = "ButtonItemSaveAs"
        Me.ButtonItemSaveAs.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ButtonItemSavetoFile, Me.ButtonItemSavetoLibrary})
        Me.ButtonItemSaveAs.Text = "Save &As"
        '
        'Button_MainMenu_Print
        '
        Me.Button_MainMenu_Print.Image = My.Resources.printer_32
        Me.Button_MainMenu_Print.Name = "Button_MainMenu_Print"
        Me.Button_MainMenu_Print.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.Button_PrintMenu_Print, Me.Button_PrintMenu_QuickPrint, Me.Button_PrintMenu_PrintPreview})
        Me.Button_MainMenu_Print.Text = "&Print"
        '
        'ItemContainer24
        '
        Me.ItemContainer24.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.ItemContainer24.Name = "ItemContainer24"
        Me.ItemContainer24.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ButtonItemOpen, Me.ButtonItemOpenTemplates})
        '
        'ItemContainer3
        '
        Me.ItemContainer3.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.ItemContainer3.Name = "ItemContainer3"
        Me.ItemContainer3.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ButtonItemNew, Me.ItemContainer24, Me.ButtonItemSaveFile, Me.ButtonItemSaveAs, Me.ButtonItemSaveAll, Me.Button_MainMenu_Print, Me.ButtonItemClose, Me.ButtonItemWelcomeWizard})
        '
        'ItemContainer19
        '
        Me.ItemContainer19.Name = "ItemContainer19"
        Me.ItemContainer19.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ButtonItemClear})
        '
        'ItemContainer17
        '
        Me.ItemContainer17.Name = "ItemContainer17"
        Me.ItemContainer17.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.labelItemRecentDoc, Me.ItemContainer19})
        '
        'ItemContainer18
        '
        Me.ItemContainer18.Name = "ItemContainer18"
        Me.ItemContainer18.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.QItemContainer13, Me.ItemContainer21})
        '
        'ItemContainer4
        '
        Me.ItemContainer4.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.ItemContainer4.Name = "ItemContainer4"
        Me.ItemContainer4.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ItemContainer17, Me.ItemContainer18})
        '
        'ItemContainer2
        '
        Me.ItemContainer2.Name = "ItemContainer2"
        Me.ItemContainer2.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ItemContainer3, Me.ItemContainer4})
        '
        'ItemContainer15
        '
        Me.ItemContainer15.Name = "ItemContainer15"
        Me.ItemContainer15.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ButtonItemOptionsMain, Me.ButtonItemExit})
        '
        'ItemContainer1
        '
        Me.ItemContainer1.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.ItemContainer1.Name = "ItemContainer1"
        Me.ItemContainer1.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ItemContainer2, Me.ItemContainer15})
        '
        'Office2007StartButton1
        '
        Me.Office2007StartButton1.Image = My.Resources.editorImg38
        Me.Office2007StartButton1.Name = "Office2007StartButton1"
        Me.Office2007StartButton1.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ItemContainer1})
        Me.Office2007StartButton1.Text = "&File"
        '
        'QatCustomizeItem1
        '
        Me.QatCustomizeItem1.Name = "QatCustomizeItem1"
        '
        'QItemContainer20
        '
        Me.QItemContainer20.Name = "QItemContainer20"
        '
        'QItemContainer21
        '
        Me.QItemContainer21.Name = "QItemContainer21"
        '
        'LabelItem1
        '
        Me.LabelItem1.Name = "LabelItem1"
        '
        'ItemContainer5
        '
        Me.ItemContainer5.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.ItemContainer5.Name = "ItemContainer5"
        Me.ItemContainer5.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ButtonItemCut, Me.ButtonItemCopy})
        '
        'ItemContainer16
        '
        Me.ItemContainer16.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.ItemContainer16.Name = "ItemContainer16"
        Me.ItemContainer16.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ButtonItemQuickEdit, Me.ButtonItemQuickEditOnce, Me.ButtonItemScreenshot})
        '
        'RibbonBarClipboard
        '
        Me.RibbonBarClipboard.Dock = System.Windows.Forms.DockStyle.Left
        Me.RibbonBarClipboard.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ButtonItemPaste, Me.ItemContainer5, Me.ItemContainer16})
        Me.RibbonBarClipboard.Name = "RibbonBarClipboard"
        Me.RibbonBarClipboard.Text = "Clipboard"
        '
        'RibbonBarEdit
        '
        Me.RibbonBarEdit.Dock = System.Windows.Forms.DockStyle.Left
        Me.RibbonBarEdit.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ButtonItemUndo, Me.ButtonItemRedo})
        Me.RibbonBarEdit.Name = "RibbonBarEdit"
        Me.RibbonBarEdit.Text = "Edit"
        '
        'ItemContainerF1
        '
        Me.ItemContainerF1.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.ItemContainerF1.Name = "ItemContainerF1"
        Me.ItemContainerF1.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ButtonItemFind})
        '
        'ItemContainer10
        '
        Me.ItemContainer10.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.ItemContainer10.Name = "ItemContainer10"
        Me.ItemContainer10.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ButtonItemReplace, Me.ButtonItemFindInFiles})
        '
        'RibbonBarFindReplace
        '
        Me.RibbonBarFindReplace.Dock = System.Windows.Forms.DockStyle.Left
        Me.RibbonBarFindReplace.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ItemContainerF1, Me.ItemContainer10})
        Me.RibbonBarFindReplace.Name = "RibbonBarFindReplace"
        Me.RibbonBarFindReplace.Text = "Find"
        '
        'RibbonBarEditor
        '
        Me.RibbonBarEditor.Dock = System.Windows.Forms.DockStyle.Left
        Me.RibbonBarEditor.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ButtonItemFormat, Me.ButtonItemTabtoSpace, Me.ButtonItemFont})
        Me.RibbonBarEditor.Name = "RibbonBarEditor"
        Me.RibbonBarEditor.Text = "Editor"
        '
        'RibbonBarTab
        '
        Me.RibbonBarTab.Dock = System.Windows.Forms.DockStyle.Left
        Me.RibbonBarTab.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ButtonItemShowConsole, Me.ButtonItemTabLeft, Me.ButtonItemTabRight, Me.ButtonItemTabClose})
        Me.RibbonBarTab.Name = "RibbonBarTab"
        Me.RibbonBarTab.Text = "Tabs"
        '
        'RibbonBarConsole
        '
        Me.RibbonBarConsole.Dock = System.Windows.Forms.DockStyle.Left
        Me.RibbonBarConsole.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ButtonItemStopExecution, Me.ButtonItemClearScreen, Me.ButtonItemLogSession, Me.ButtonItemConsoleSetting, Me.ButtonItemCursorSetting, Me.ButtonItemAddfonts})
        Me.RibbonBarConsole.Name = "RibbonBarConsole"
        Me.RibbonBarConsole.Text = "Console"
        '
        'ItemContainer6
        '
        Me.ItemContainer6.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.ItemContainer6.Name = "ItemContainer6"
        Me.ItemContainer6.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ButtonItemSaveBuffer, Me.ButtonItemRestoreBuffer, Me.ButtonItemBufferResize})
        '
        'SliderItemOpacity
        '
        Me.SliderItemOpacity.Maximum = 100
        Me.SliderItemOpacity.Name = "SliderItemOpacity"
        Me.SliderItemOpacity.Text = "Opacity"
        Me.SliderItemOpacity.Value = 100
        '
        'ItemContainer7
        '
        Me.ItemContainer7.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.ItemContainer7.Name = "ItemContainer7"
        Me.ItemContainer7.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.SliderItemOpacity})
        '
        'RibbonBarMode
        '
        Me.RibbonBarMode.Dock = System.Windows.Forms.DockStyle.Left
        Me.RibbonBarMode.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ButtonItemMinimode, Me.ItemContainer6, Me.ItemContainer7})
        Me.RibbonBarMode.Name = "RibbonBarMode"
        Me.RibbonBarMode.Text = "Mode"
        '
        'RibbonBarManage
        '
        Me.RibbonBarManage.Dock = System.Windows.Forms.DockStyle.Left
        Me.RibbonBarManage.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ButtonItemProfiles, Me.ButtonItemSnapIns, Me.ButtonItemModules, Me.ButtonItemOptions, Me.ButtonItemRunElevated})
        Me.RibbonBarManage.Name = "RibbonBarManage"
        Me.RibbonBarManage.Text = "Manage"
        '
        'ItemContainer9
        '
        Me.ItemContainer9.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.ItemContainer9.Name = "ItemContainer9"
        Me.ItemContainer9.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ButtonItemPrefConfirm, Me.ButtonItemPrefError, Me.ButtonItemPrefWarning})
        '
        'ItemContainer11
        '
        Me.ItemContainer11.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.ItemContainer11.Name = "ItemContainer11"
        Me.ItemContainer11.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ButtonItemPrefProgress, Me.ButtonItemPrefVerbose, Me.ButtonItemPrefDebug})
        '
        'RibbonBarPSPreferences
        '
        Me.RibbonBarPSPreferences.Dock = System.Windows.Forms.DockStyle.Left
        Me.RibbonBarPSPreferences.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ItemContainer9, Me.ItemContainer11})
        Me.RibbonBarPSPreferences.Name = "RibbonBarPSPreferences"
        Me.RibbonBarPSPreferences.Text = "Preferences"
        '
        'RibbonBarUtilities
        '
        Me.RibbonBarUtilities.Dock = System.Windows.Forms.DockStyle.Left
        Me.RibbonBarUtilities.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ButtonItemPublishToModule, Me.ButtonItemCloneParams, Me.ButtonItemRegExEval, Me.ButtonItemNewGUID})
        Me.RibbonBarUtilities.Name = "RibbonBarUtilities"
        Me.RibbonBarUtilities.Text = "Utilities"
        '
        'RibbonPanel1
        '
        Me.RibbonPanel1.Controls.Add(Me.RibbonBarUtilities)
        Me.RibbonPanel1.Controls.Add(Me.RibbonBarPSPreferences)
        Me.RibbonPanel1.Controls.Add(Me.RibbonBarManage)
        Me.RibbonPanel1.Controls.Add(Me.RibbonBarMode)
        Me.RibbonPanel1.Controls.Add(Me.RibbonBarConsole)
        Me.RibbonPanel1.Controls.Add(Me.RibbonBarTab)
        Me.RibbonPanel1.Controls.Add(Me.RibbonBarEditor)
        Me.RibbonPanel1.Controls.Add(Me.RibbonBarFindReplace)
        Me.RibbonPanel1.Controls.Add(Me.RibbonBarEdit)
        Me.RibbonPanel1.Controls.Add(Me.RibbonBarClipboard)
        Me.RibbonPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RibbonPanel1.Name = "RibbonPanel1"
        '
        'RibbonTabItemHome
        '
        Me.RibbonTabItemHome.Name = "RibbonTabItemHome"
        Me.RibbonTabItemHome.Panel = Me.RibbonPanel1
        Me.RibbonTabItemHome.Text = "&Home"
        '
        'ButtonItemStartPage
        '
        Me.ButtonItemStartPage.Name = "ButtonItemStartPage"
        Me.ButtonItemStartPage.Text = "Start Page"
        '
        'ButtonItemConsole
        '
        Me.ButtonItemConsole.Name = "ButtonItemConsole"
        Me.ButtonItemConsole.Text = "Console"
        '
        'ItemContainer20
        '
        Me.ItemContainer20.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.ItemContainer20.Name = "ItemContainer20"
        Me.ItemContainer20.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ButtonItemStartPage, Me.ButtonItemConsole})
        '
        'RibbonBarShowHide
        '
        Me.RibbonBarShowHide.Dock = System.Windows.Forms.DockStyle.Left
        Me.RibbonBarShowHide.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ItemContainer20, Me.ButtonItemLibraryView, Me.ButtonItemSystemExplorerView, Me.ButtonItemSnippetsView, Me.ButtonItemHistoryView, Me.ButtonItemVariablesView, Me.ButtonItemRemotingView, Me.ButtonItemFindResultsView, Me.ButtonItemSourceControlView})
        Me.RibbonBarShowHide.Name = "RibbonBarShowHide"
        Me.RibbonBarShowHide.Text = "Show/Hide"
        '
        'RibbonBarViewUtil
        '
        Me.RibbonBarViewUtil.Dock = System.Windows.Forms.DockStyle.Left
        Me.RibbonBarViewUtil.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ButtonItemCallStackView, Me.ButtonItemBreakpointsView, Me.ButtonItemBookmarksView})
        Me.RibbonBarViewUtil.Name = "RibbonBarViewUtil"
        Me.RibbonBarViewUtil.Text = "Debugging"
        '
        'RibbonBarLayoutPerferences
        '
        Me.RibbonBarLayoutPerferences.Dock = System.Windows.Forms.DockStyle.Left
        Me.RibbonBarLayoutPerferences.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ButtonItemBasicLayout, Me.ButtonItemAdvanceLayout, Me.ButtonItemCustomLayout})
        Me.RibbonBarLayoutPerferences.Name = "RibbonBarLayoutPerferences"
        Me.RibbonBarLayoutPerferences.Text = "Layout"
        '
        'RibbonPanel3
        '
        Me.RibbonPanel3.Controls.Add(Me.RibbonBarLayoutPerferences)
        Me.RibbonPanel3.Controls.Add(Me.RibbonBarViewUtil)
        Me.RibbonPanel3.Controls.Add(Me.RibbonBarShowHide)
        Me.RibbonPanel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RibbonPanel3.Name = "RibbonPanel3"
        '
        'RibbonTabItemView
        '
        Me.RibbonTabItemView.Name = "RibbonTabItemView"
        Me.RibbonTabItemView.Panel = Me.RibbonPanel3
        Me.RibbonTabItemView.Text = "&View"
        '
        'RibbonBarNetwork
        '
        Me.RibbonBarNetwork.Dock = System.Windows.Forms.DockStyle.Left
        Me.RibbonBarNetwork.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ButtonItemGetScripts, Me.ButtonItemPublishScript})
        Me.RibbonBarNetwork.Name = "RibbonBarNetwork"
        Me.RibbonBarNetwork.Text = "Network Share"
        '
        'RibbonBarCommunity
        '
        Me.RibbonBarCommunity.Dock = System.Windows.Forms.DockStyle.Left
        Me.RibbonBarCommunity.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ButtonItemDownloadScript, Me.ButtonItemSubmitScript, Me.ButtonItemMelretroAD})
        Me.RibbonBarCommunity.Name = "RibbonBarCommunity"
        Me.RibbonBarCommunity.Text = "Community"
        '
        'RibbonBarEmail
        '
        Me.RibbonBarEmail.Dock = System.Windows.Forms.DockStyle.Left
        Me.RibbonBarEmail.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ButtonItemEmailScript})
        Me.RibbonBarEmail.Name = "RibbonBarEmail"
        Me.RibbonBarEmail.Text = "Email"
        '
        'RibbonPanel2
        '
        Me.RibbonPanel2.Controls.Add(Me.RibbonBarEmail)
        Me.RibbonPanel2.Controls.Add(Me.RibbonBarCommunity)
        Me.RibbonPanel2.Controls.Add(Me.RibbonBarNetwork)
        Me.RibbonPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RibbonPanel2.Name = "RibbonPanel2"
        '
        'RibbonTabItemCollaborate
        '
        Me.RibbonTabItemCollaborate.Name = "RibbonTabItemCollaborate"
        Me.RibbonTabItemCollaborate.Panel = Me.RibbonPanel2
        Me.RibbonTabItemCollaborate.Text = "&Collaborate"
        '
        'RibbonControlPSP
        '
        Me.RibbonControlPSP.Controls.Add(Me.RibbonPanel1)
        Me.RibbonControlPSP.Controls.Add(Me.RibbonPanel3)
        Me.RibbonControlPSP.Controls.Add(Me.RibbonPanel2)
        Me.RibbonControlPSP.Dock = System.Windows.Forms.DockStyle.Top
        Me.RibbonControlPSP.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.RibbonTabItemHome, Me.RibbonTabItemView, Me.RibbonTabItemCollaborate, Me.buttonChangeStyle, Me.ButtonItemStartHelp})
        Me.RibbonControlPSP.Name = "RibbonControlPSP"
        Me.RibbonControlPSP.QuickToolbarItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.Office2007StartButton1, Me.QatCustomizeItem1})
        Me.RibbonControlPSP.Size = New System.Drawing.Size(1024, 150)
        '
        'ContextMenuStripTab
        '
        Me.ContextMenuStripTab.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NewToolStripMenuItem, Me.SaveToolStripMenuItem, Me.SaveAllToolStripMenuItem, Me.ToolStripMenuItem1, Me.CloseToolStripMenuItem, Me.CloseAllButThisAndTheConsoleToolStripMenuItem, Me.CloseAllExceptForConsoleToolStripMenuItem, Me.ToolStripSeparator2, Me.FullFilenameToClipboardToolStripMenuItem, Me.OpenContainingFolderToolStripMenuItem, Me.ReloadFromDiskToolStripMenuItem})
        Me.ContextMenuStripTab.Name = "ContextMenuStripTab"
        '
        'NewToolStripMenuItem
        '
        Me.NewToolStripMenuItem.Name = "NewToolStripMenuItem"
        Me.NewToolStripMenuItem.Text = "New"
        '
        'SaveToolStripMenuItem
        '
        Me.SaveToolStripMenuItem.Name = "SaveToolStripMenuItem"
        Me.SaveToolStripMenuItem.Text = "Save"
        '
        'SaveAllToolStripMenuItem
        '
        Me.SaveAllToolStripMenuItem.Name = "SaveAllToolStripMenuItem"
        Me.SaveAllToolStripMenuItem.Text = "Save All"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        '
        'CloseToolStripMenuItem
        '
        Me.CloseToolStripMenuItem.Name = "CloseToolStripMenuItem"
        Me.CloseToolStripMenuItem.Text = "Close"
        '
        'CloseAllButThisAndTheConsoleToolStripMenuItem
        '
        Me.CloseAllButThisAndTheConsoleToolStripMenuItem.Name = "CloseAllButThisAndTheConsoleToolStripMenuItem"
        Me.CloseAllButThisAndTheConsoleToolStripMenuItem.Text = "Close All but This and the Console"
        '
        'CloseAllExceptForConsoleToolStripMenuItem
        '
        Me.CloseAllExceptForConsoleToolStripMenuItem.Name = "CloseAllExceptForConsoleToolStripMenuItem"
        Me.CloseAllExceptForConsoleToolStripMenuItem.Text = "Close All except for the Console"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        '
        'FullFilenameToClipboardToolStripMenuItem
        '
        Me.FullFilenameToClipboardToolStripMenuItem.Name = "FullFilenameToClipboardToolStripMenuItem"
        Me.FullFilenameToClipboardToolStripMenuItem.Text = "Full Filename to Clipboard"
        '
        'OpenContainingFolderToolStripMenuItem
        '
        Me.OpenContainingFolderToolStripMenuItem.Name = "OpenContainingFolderToolStripMenuItem"
        Me.OpenContainingFolderToolStripMenuItem.Text = "Open Containing Folder"
        '
        'ReloadFromDiskToolStripMenuItem
        '
        Me.ReloadFromDiskToolStripMenuItem.Name = "ReloadFromDiskToolStripMenuItem"
        Me.ReloadFromDiskToolStripMenuItem.Text = "Reload from Disk"
        '
        'ContextMenuStripTray
        '
        Me.ContextMenuStripTray.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ShowFullUIToolStripMenuItem})
        Me.ContextMenuStripTray.Name = "ContextMenuStripTray"
        '
        'ShowFullUIToolStripMenuItem
        '
        Me.ShowFullUIToolStripMenuItem.Name = "ShowFullUIToolStripMenuItem"
        Me.ShowFullUIToolStripMenuItem.Text = "Show Full UI"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        '
        'ToolStripButton1
        '
        Me.ToolStripButton1.Name = "ToolStripButton1"
        '
        'BackgroundWorkerInitISense
        '
        Me.BackgroundWorkerInitISense.WorkerReportsProgress = True
        Me.BackgroundWorkerInitISense.WorkerSupportsCancellation = True
        '
        'TimerWS
        '
        Me.TimerWS.Enabled = True
        Me.TimerWS.Interval = 60000
        '
        'ct
        '
        Me.ct.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ct.Name = "ct"
        '
        'PanelDockContainerConsole
        '
        Me.PanelDockContainerConsole.Controls.Add(Me.ct)
        Me.PanelDockContainerConsole.Name = "PanelDockContainerConsole"
        '
        'DockContainerItemConsole
        '
        Me.DockContainerItemConsole.Control = Me.PanelDockContainerConsole
        Me.DockContainerItemConsole.Image = My.Resources.console
        Me.DockContainerItemConsole.Name = "DockContainerItemConsole"
        Me.DockContainerItemConsole.Text = "Console"
        '
        'PanelDockContainerGettingStarted
        '
        Me.PanelDockContainerGettingStarted.Name = "PanelDockContainerGettingStarted"
        '
        'DockContainerItemGettingStarted
        '
        Me.DockContainerItemGettingStarted.Control = Me.PanelDockContainerGettingStarted
        Me.DockContainerItemGettingStarted.Image = My.Resources.home
        Me.DockContainerItemGettingStarted.Name = "DockContainerItemGettingStarted"
        Me.DockContainerItemGettingStarted.Text = "Getting Started"
        '
        'WebHelp1
        '
        Me.WebHelp1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WebHelp1.Name = "WebHelp1"
        '
        'PanelDockContainerWeb
        '
        Me.PanelDockContainerWeb.Controls.Add(Me.WebHelp1)
        Me.PanelDockContainerWeb.Name = "PanelDockContainerWeb"
        '
        'DockContainerItemWeb
        '
        Me.DockContainerItemWeb.Control = Me.PanelDockContainerWeb
        Me.DockContainerItemWeb.Image = My.Resources.earth
        Me.DockContainerItemWeb.Name = "DockContainerItemWeb"
        Me.DockContainerItemWeb.Text = "Web"
        Me.DockContainerItemWeb.Visible = False
        '
        'QuickClickLibrary
        '
        Me.QuickClickLibrary.Dock = System.Windows.Forms.DockStyle.Fill
        Me.QuickClickLibrary.Name = "QuickClickLibrary"
        '
        'PanelDockContainer6
        '
        Me.PanelDockContainer6.Controls.Add(Me.QuickClickLibrary)
        Me.PanelDockContainer6.Name = "PanelDockContainer6"
        '
        'DockContainerItem9
        '
        Me.DockContainerItem9.Control = Me.PanelDockContainer6
        Me.DockContainerItem9.Name = "DockContainerItem9"
        Me.DockContainerItem9.Text = "Library"
        '
        'SystemExplorer
        '
        Me.SystemExplorer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SystemExplorer.Name = "SystemExplorer"
        '
        'PanelDockContainer8
        '
        Me.PanelDockContainer8.Controls.Add(Me.SystemExplorer)
        Me.PanelDockContainer8.Name = "PanelDockContainer8"
        '
        'DockContainerItem11
        '
        Me.DockContainerItem11.Control = Me.PanelDockContainer8
        Me.DockContainerItem11.Name = "DockContainerItem11"
        Me.DockContainerItem11.Text = "System Explorer"
        '
        'UserControlSnippets
        '
        Me.UserControlSnippets.Dock = System.Windows.Forms.DockStyle.Fill
        Me.UserControlSnippets.Name = "UserControlSnippets"
        '
        'PanelDockContainer5
        '
        Me.PanelDockContainer5.Controls.Add(Me.UserControlSnippets)
        Me.PanelDockContainer5.Name = "PanelDockContainer5"
        '
        'DockContainerItem8
        '
        Me.DockContainerItem8.Control = Me.PanelDockContainer5
        Me.DockContainerItem8.Image = My.Resources.snippet
        Me.DockContainerItem8.Name = "DockContainerItem8"
        Me.DockContainerItem8.Text = "Snippets"
        '
        'BarSolutionTree
        '
        Me.BarSolutionTree.Controls.Add(Me.PanelDockContainer6)
        Me.BarSolutionTree.Controls.Add(Me.PanelDockContainer8)
        Me.BarSolutionTree.Controls.Add(Me.PanelDockContainer5)
        Me.BarSolutionTree.GrabHandleStyle = DevComponents.DotNetBar.eGrabHandleStyle.Caption
        Me.BarSolutionTree.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.DockContainerItem9, Me.DockContainerItem11, Me.DockContainerItem8})
        Me.BarSolutionTree.LayoutType = DevComponents.DotNetBar.eLayoutType.DockContainer
        Me.BarSolutionTree.Name = "BarSolutionTree"
        Me.BarSolutionTree.Text = "Library"
        '
        'UserControlVar
        '
        Me.UserControlVar.Dock = System.Windows.Forms.DockStyle.Fill
        Me.UserControlVar.Name = "UserControlVar"
        '
        'PanelDockContainer2
        '
        Me.PanelDockContainer2.Controls.Add(Me.UserControlVar)
        Me.PanelDockContainer2.Name = "PanelDockContainer2"
        '
        'DockContainerItem2
        '
        Me.DockContainerItem2.Control = Me.PanelDockContainer2
        Me.DockContainerItem2.Image = My.Resources.variableswindow
        Me.DockContainerItem2.Name = "DockContainerItem2"
        Me.DockContainerItem2.Text = "Variables"
        '
        'UserControlCommandHistory
        '
        Me.UserControlCommandHistory.Dock = System.Windows.Forms.DockStyle.Fill
        Me.UserControlCommandHistory.Name = "UserControlCommandHistory"
        '
        'PanelDockContainer1
        '
        Me.PanelDockContainer1.Controls.Add(Me.UserControlCommandHistory)
        Me.PanelDockContainer1.Name = "PanelDockContainer1"
        '
        'DockContainerItem1
        '
        Me.DockContainerItem1.Control = Me.PanelDockContainer1
        Me.DockContainerItem1.Image = My.Resources.history
        Me.DockContainerItem1.Name = "DockContainerItem1"
        Me.DockContainerItem1.Text = "History"
        '
        'UserControlRemote
        '
        Me.UserControlRemote.Dock = System.Windows.Forms.DockStyle.Fill
        Me.UserControlRemote.Name = "UserControlRemote"
        '
        'PanelDockContainer4
        '
        Me.PanelDockContainer4.Controls.Add(Me.UserControlRemote)
        Me.PanelDockContainer4.Name = "PanelDockContainer4"
        '
        'DockContainerItem5
        '
        Me.DockContainerItem5.Control = Me.PanelDockContainer4
        Me.DockContainerItem5.Image = My.Resources.console_network
        Me.DockContainerItem5.Name = "DockContainerItem5"
        Me.DockContainerItem5.Text = "Remoting"
        '
        'UserControlFileSCC1
        '
        Me.UserControlFileSCC1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.UserControlFileSCC1.Name = "UserControlFileSCC1"
        '
        'PanelDockContainer3
        '
        Me.PanelDockContainer3.Controls.Add(Me.UserControlFileSCC1)
        Me.PanelDockContainer3.Name = "PanelDockContainer3"
        '
        'DockContainerItem4
        '
        Me.DockContainerItem4.Control = Me.PanelDockContainer3
        Me.DockContainerItem4.Image = My.Resources.historyscc
        Me.DockContainerItem4.Name = "DockContainerItem4"
        Me.DockContainerItem4.Text = "Source Control"
        '
        'BarVariables
        '
        Me.BarVariables.Controls.Add(Me.PanelDockContainer2)
        Me.BarVariables.Controls.Add(Me.PanelDockContainer1)
        Me.BarVariables.Controls.Add(Me.PanelDockContainer4)
        Me.BarVariables.Controls.Add(Me.PanelDockContainer3)
        Me.BarVariables.GrabHandleStyle = DevComponents.DotNetBar.eGrabHandleStyle.Caption
        Me.BarVariables.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.DockContainerItem2, Me.DockContainerItem1, Me.DockContainerItem5, Me.DockContainerItem4})
        Me.BarVariables.LayoutType = DevComponents.DotNetBar.eLayoutType.DockContainer
        Me.BarVariables.Name = "BarVariables"
        Me.BarVariables.Text = "Variables"
        '
        'PanelConsoleM
        '
        Me.PanelConsoleM.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelConsoleM.Name = "PanelConsoleM"
        '
        'PanelDockContainerConsoleM
        '
        Me.PanelDockContainerConsoleM.Controls.Add(Me.PanelConsoleM)
        Me.PanelDockContainerConsoleM.Name = "PanelDockContainerConsoleM"
        '
        'DockContainerItemConsoleM
        '
        Me.DockContainerItemConsoleM.Control = Me.PanelDockContainerConsoleM
        Me.DockContainerItemConsoleM.Image = My.Resources.console
        Me.DockContainerItemConsoleM.Name = "DockContainerItemConsoleM"
        Me.DockContainerItemConsoleM.Text = "Console"
        '
        'UserControlFindResults1
        '
        Me.UserControlFindResults1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.UserControlFindResults1.Name = "UserControlFindResults1"
        '
        'PanelDockContainer7
        '
        Me.PanelDockContainer7.Controls.Add(Me.UserControlFindResults1)
        Me.PanelDockContainer7.Name = "PanelDockContainer7"
        '
        'DockContainerItem10
        '
        Me.DockContainerItem10.Control = Me.PanelDockContainer7
        Me.DockContainerItem10.Image = My.Resources.find
        Me.DockContainerItem10.Name = "DockContainerItem10"
        Me.DockContainerItem10.Text = "Find Results"
        '
        'UserControlCallStack1
        '
        Me.UserControlCallStack1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.UserControlCallStack1.Name = "UserControlCallStack1"
        '
        'PanelDockContainer9
        '
        Me.PanelDockContainer9.Controls.Add(Me.UserControlCallStack1)
        Me.PanelDockContainer9.Name = "PanelDockContainer9"
        '
        'DockContainerItem12
        '
        Me.DockContainerItem12.Control = Me.PanelDockContainer9
        Me.DockContainerItem12.Name = "DockContainerItem12"
        Me.DockContainerItem12.Text = "Call Stack"
        '
        'UserControlBreakpoint1
        '
        Me.UserControlBreakpoint1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.UserControlBreakpoint1.Name = "UserControlBreakpoint1"
        '
        'PanelDockContainer10
        '
        Me.PanelDockContainer10.Controls.Add(Me.UserControlBreakpoint1)
        Me.PanelDockContainer10.Name = "PanelDockContainer10"
        '
        'DockContainerItem13
        '
        Me.DockContainerItem13.Control = Me.PanelDockContainer10
        Me.DockContainerItem13.Image = My.Resources.breakpoint
        Me.DockContainerItem13.Name = "DockContainerItem13"
        Me.DockContainerItem13.Text = "Breakpoints"
        '
        'UserControlBookmark1
        '
        Me.UserControlBookmark1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.UserControlBookmark1.Name = "UserControlBookmark1"
        '
        'PanelDockContainer11
        '
        Me.PanelDockContainer11.Controls.Add(Me.UserControlBookmark1)
        Me.PanelDockContainer11.Name = "PanelDockContainer11"
        '
        'DockContainerItem14
        '
        Me.DockContainerItem14.Control = Me.PanelDockContainer11
        Me.DockContainerItem14.Image = My.Resources.bookmark_toogle
        Me.DockContainerItem14.Name = "DockContainerItem14"
        Me.DockContainerItem14.Text = "Bookmarks"
        '
        'BarConsoleM
        '
        Me.BarConsoleM.Controls.Add(Me.PanelDockContainerConsoleM)
        Me.BarConsoleM.Controls.Add(Me.PanelDockContainer7)
        Me.BarConsoleM.Controls.Add(Me.PanelDockContainer9)
        Me.BarConsoleM.Controls.Add(Me.PanelDockContainer10)
        Me.BarConsoleM.Controls.Add(Me.PanelDockContainer11)
        Me.BarConsoleM.GrabHandleStyle = DevComponents.DotNetBar.eGrabHandleStyle.Caption
        Me.BarConsoleM.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.DockContainerItemConsoleM, Me.DockContainerItem10, Me.DockContainerItem12, Me.DockContainerItem13, Me.DockContainerItem14})
        Me.BarConsoleM.LayoutType = DevComponents.DotNetBar.eLayoutType.DockContainer
        Me.BarConsoleM.Name = "BarConsoleM"
        Me.BarConsoleM.Text = "Console"
        '
        'DockContainerItem3
        '
        Me.DockContainerItem3.Name = "DockContainerItem3"
        '
        'DockContainerItem6
        '
        Me.DockContainerItem6.Name = "DockContainerItem6"
        '
        'DockContainerItem7
        '
        Me.DockContainerItem7.Name = "DockContainerItem7"
        '
        'DockContainerError
        '
        Me.DockContainerError.Name = "DockContainerError"
        '
        'BarStatus
        '
        Me.BarStatus.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.LabelItemStatus, Me.LabelStatus, Me.LabelPosition, Me.LabelItemPrivilegesWarning})
        Me.BarStatus.Name = "BarStatus"
        Me.BarStatus.Text = "Status"
        '
        'DockSite1
        '
        Me.DockSite1.Controls.Add(Me.BarSolutionTree)
        Me.DockSite1.Dock = System.Windows.Forms.DockStyle.Left
        Me.DockSite1.Name = "DockSite1"
        Me.DockSite1.Size = New System.Drawing.Size(250, 400)
        '
        'DockSite2
        '
        Me.DockSite2.Dock = System.Windows.Forms.DockStyle.Top
        Me.DockSite2.Name = "DockSite2"
        Me.DockSite2.Size = New System.Drawing.Size(1024, 0)
        '
        'DockSite3
        '
        Me.DockSite3.Controls.Add(Me.BarVariables)
        Me.DockSite3.Dock = System.Windows.Forms.DockStyle.Right
        Me.DockSite3.Name = "DockSite3"
        Me.DockSite3.Size = New System.Drawing.Size(250, 400)
        '
        'DockSite4
        '
        Me.DockSite4.Controls.Add(Me.BarConsoleM)
        Me.DockSite4.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.DockSite4.Name = "DockSite4"
        Me.DockSite4.Size = New System.Drawing.Size(1024, 200)
        '
        'DockSite5
        '
        Me.DockSite5.Dock = System.Windows.Forms.DockStyle.Left
        Me.DockSite5.Name = "DockSite5"
        Me.DockSite5.Size = New System.Drawing.Size(0, 400)
        '
        'DockSite6
        '
        Me.DockSite6.Dock = System.Windows.Forms.DockStyle.Right
        Me.DockSite6.Name = "DockSite6"
        Me.DockSite6.Size = New System.Drawing.Size(0, 400)
        '
        'DockSite7
        '
        Me.DockSite7.Dock = System.Windows.Forms.DockStyle.Top
        Me.DockSite7.Name = "DockSite7"
        Me.DockSite7.Size = New System.Drawing.Size(1024, 0)
        '
        'DockSite8
        '
        Me.DockSite8.Controls.Add(Me.BarStatus)
        Me.DockSite8.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.DockSite8.Name = "DockSite8"
        Me.DockSite8.Size = New System.Drawing.Size(1024, 25)
        '
        'DotNetBarManager1
        '
        Me.DotNetBarManager1.BottomDockSite = Me.DockSite4
        Me.DotNetBarManager1.LeftDockSite = Me.DockSite1
        Me.DotNetBarManager1.ParentForm = Me
        Me.DotNetBarManager1.RightDockSite = Me.DockSite3
        Me.DotNetBarManager1.ToolbarBottomDockSite = Me.DockSite8
        Me.DotNetBarManager1.ToolbarLeftDockSite = Me.DockSite5
        Me.DotNetBarManager1.ToolbarRightDockSite = Me.DockSite6
        Me.DotNetBarManager1.ToolbarTopDockSite = Me.DockSite7
        Me.DotNetBarManager1.TopDockSite = Me.DockSite2
        '
        'PictureBoxMelretro
        '
        Me.PictureBoxMelretro.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PictureBoxMelretro.Name = "PictureBoxMelretro"
        '
        'TableLayoutPanelMelretro
        '
        Me.TableLayoutPanelMelretro.Controls.Add(Me.PictureBoxMelretro, 0, 0)
        Me.TableLayoutPanelMelretro.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanelMelretro.Name = "TableLayoutPanelMelretro"
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.TableLayoutPanelMelretro)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Name = "Panel2"
        '
        'Panel1
        '
        'No code shows or fills Panel1, Panel2 or the banner table in them, so they stay hidden.
        Me.Panel1.Controls.Add(Me.Panel2)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Visible = False
        '
        'BarMainApp
        '
        Me.BarMainApp.Controls.Add(Me.PanelDockContainerConsole)
        Me.BarMainApp.Controls.Add(Me.PanelDockContainerGettingStarted)
        Me.BarMainApp.Controls.Add(Me.PanelDockContainerWeb)
        Me.BarMainApp.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BarMainApp.LayoutType = DevComponents.DotNetBar.eLayoutType.DockContainer
        Me.BarMainApp.Name = "BarMainApp"
        Me.BarMainApp.Text = "Documents"
        'The document tabs go in once everything their change handler touches is in place: adding
        'them selects the console tab and raises BarMainApp.DockTabChange. The dock sites join the
        'form only after that, so the handler still reads the console bar as shown.
        Me.BarMainApp.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.DockContainerItemConsole, Me.DockContainerItemGettingStarted, Me.DockContainerItemWeb})
        '
        'PSPlusApp
        '
        Me.ClientSize = New System.Drawing.Size(1024, 768)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.BarMainApp)
        Me.Controls.Add(Me.DockSite1)
        Me.Controls.Add(Me.DockSite3)
        Me.Controls.Add(Me.DockSite2)
        Me.Controls.Add(Me.DockSite4)
        Me.Controls.Add(Me.DockSite5)
        Me.Controls.Add(Me.DockSite6)
        Me.Controls.Add(Me.DockSite7)
        Me.Controls.Add(Me.DockSite8)
        Me.Controls.Add(Me.RibbonControlPSP)
        Me.Name = "PSPlusApp"
        Me.Text = "PowerShellPlus"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
