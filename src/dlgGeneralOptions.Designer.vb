Partial Class dlgGeneralOptions
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgGeneralOptions))
        Me.OK_Button = New System.Windows.Forms.Button
        Me.Cancel_Button = New System.Windows.Forms.Button
        Me.ItemPanel1 = New DevComponents.DotNetBar.ItemPanel
        Me.ButtonItemStartup = New DevComponents.DotNetBar.ButtonItem
        Me.ButtonItemAutoCompletion = New DevComponents.DotNetBar.ButtonItem
        Me.ButtonItemConsole = New DevComponents.DotNetBar.ButtonItem
        Me.ButtonItemEditor = New DevComponents.DotNetBar.ButtonItem
        Me.ButtonItemUserSettings = New DevComponents.DotNetBar.ButtonItem
        Me.ButtonItemQuickClickLibrary = New DevComponents.DotNetBar.ButtonItem
        Me.ButtonItemEmail = New DevComponents.DotNetBar.ButtonItem
        Me.ButtonItemSharing = New DevComponents.DotNetBar.ButtonItem
        Me.ButtonItemSourceControl = New DevComponents.DotNetBar.ButtonItem
        Me.ButtonItemResources = New DevComponents.DotNetBar.ButtonItem
        Me.ItemPanelIntellisense = New DevComponents.DotNetBar.ItemPanel
        Me.PanelEx1 = New DevComponents.DotNetBar.PanelEx
        Me.ControlContainerItem1 = New DevComponents.DotNetBar.ControlContainerItem
        Me.LabelItem2 = New DevComponents.DotNetBar.LabelItem
        Me.ItemContainerCodeCompletionOptions = New DevComponents.DotNetBar.ItemContainer
        Me.optAutoIntellisense = New DevComponents.DotNetBar.CheckBoxItem
        Me.LabelItem13 = New DevComponents.DotNetBar.LabelItem
        Me.ItemContainerCodeCompletionBehavior = New DevComponents.DotNetBar.ItemContainer
        Me.optDiscardMode_All = New DevComponents.DotNetBar.CheckBoxItem
        Me.optDiscardMode_Space = New DevComponents.DotNetBar.CheckBoxItem
        Me.optDiscardMode_None = New DevComponents.DotNetBar.CheckBoxItem
        Me.LabelItem9 = New DevComponents.DotNetBar.LabelItem
        Me.ItemContainerBlackWhiteLists = New DevComponents.DotNetBar.ItemContainer
        Me.LabelItem35 = New DevComponents.DotNetBar.LabelItem
        Me.ButtonItemUpdateBWLists = New DevComponents.DotNetBar.ButtonItem
        Me.ItemPanelStartup = New DevComponents.DotNetBar.ItemPanel
        Me.PanelEx4 = New DevComponents.DotNetBar.PanelEx
        Me.ControlContainerItem4 = New DevComponents.DotNetBar.ControlContainerItem
        Me.LabelItem4 = New DevComponents.DotNetBar.LabelItem
        Me.ItemContainerTasksAtStartup = New DevComponents.DotNetBar.ItemContainer
        Me.optLoadSettings = New DevComponents.DotNetBar.CheckBoxItem
        Me.optEnableShiftOverride = New DevComponents.DotNetBar.CheckBoxItem
        Me.optAutoSizeHorizontal = New DevComponents.DotNetBar.CheckBoxItem
        Me.optStartMiniMode = New DevComponents.DotNetBar.CheckBoxItem
        Me.optTestExecutionPolicy = New DevComponents.DotNetBar.CheckBoxItem
        Me.optCrossScriptDebuging = New DevComponents.DotNetBar.CheckBoxItem
        Me.optOpenPreviouslyOpenedDocs = New DevComponents.DotNetBar.CheckBoxItem
        Me.optEvaluateCacheData = New DevComponents.DotNetBar.CheckBoxItem
        Me.LabelItem5 = New DevComponents.DotNetBar.LabelItem
        Me.ItemContainerTasksAtShutdown = New DevComponents.DotNetBar.ItemContainer
        Me.optSaveSettings = New DevComponents.DotNetBar.CheckBoxItem
        Me.LabelItem14 = New DevComponents.DotNetBar.LabelItem
        Me.ItemContainerStartupAssociateFiles = New DevComponents.DotNetBar.ItemContainer
        Me.LabelItem34 = New DevComponents.DotNetBar.LabelItem
        Me.ButtonItemAssociateFiles = New DevComponents.DotNetBar.ButtonItem
        Me.ItemContainer5 = New DevComponents.DotNetBar.ItemContainer
        Me.ItemPanelAppearance = New DevComponents.DotNetBar.ItemPanel
        Me.PanelEx2 = New DevComponents.DotNetBar.PanelEx
        Me.ControlContainerItem2 = New DevComponents.DotNetBar.ControlContainerItem
        Me.LabelItem6 = New DevComponents.DotNetBar.LabelItem
        Me.LabelItem16 = New DevComponents.DotNetBar.LabelItem
        Me.optAllFonts = New DevComponents.DotNetBar.CheckBoxItem
        Me.LabelItem19 = New DevComponents.DotNetBar.LabelItem
        Me.LabelItem21 = New DevComponents.DotNetBar.LabelItem
        Me.CheckBoxItem4 = New DevComponents.DotNetBar.CheckBoxItem
        Me.CheckBoxItem5 = New DevComponents.DotNetBar.CheckBoxItem
        Me.CheckBoxAutoSave = New DevComponents.DotNetBar.CheckBoxItem
        Me.ItemContainerEditorAutoSave = New DevComponents.DotNetBar.ItemContainer
        Me.LabelItem22 = New DevComponents.DotNetBar.LabelItem
        Me.TextSaveInterval = New DevComponents.DotNetBar.TextBoxItem
        Me.LabelItem32 = New DevComponents.DotNetBar.LabelItem
        Me.LabelItem1 = New DevComponents.DotNetBar.LabelItem
        Me.LabelItem8 = New DevComponents.DotNetBar.LabelItem
        Me.CheckBoxItem6 = New DevComponents.DotNetBar.CheckBoxItem
        Me.CheckBoxItem7 = New DevComponents.DotNetBar.CheckBoxItem
        Me.checkAutoCorrect = New DevComponents.DotNetBar.CheckBoxItem
        Me.LabelItem28 = New DevComponents.DotNetBar.LabelItem
        Me.LabelItem29 = New DevComponents.DotNetBar.LabelItem
        Me.CheckBoxItem8 = New DevComponents.DotNetBar.CheckBoxItem
        Me.CheckBoxItem9 = New DevComponents.DotNetBar.CheckBoxItem
        Me.checkUseTimeStampServer = New DevComponents.DotNetBar.CheckBoxItem
        Me.ItemContainerTimestampServer = New DevComponents.DotNetBar.ItemContainer
        Me.LabelItem30 = New DevComponents.DotNetBar.LabelItem
        Me.TextTimestampServer = New DevComponents.DotNetBar.TextBoxItem
        Me.ButtonValidTimeStampUrl = New DevComponents.DotNetBar.ButtonItem
        Me.LabelItem11 = New DevComponents.DotNetBar.LabelItem
        Me.LabelItem17 = New DevComponents.DotNetBar.LabelItem
        Me.CheckBoxItem1 = New DevComponents.DotNetBar.CheckBoxItem
        Me.CheckBoxItem2 = New DevComponents.DotNetBar.CheckBoxItem
        Me.ItemContainerStartupView = New DevComponents.DotNetBar.ItemContainer
        Me.checkUseLineNumbering = New DevComponents.DotNetBar.CheckBoxItem
        Me.checkUseWordWrap = New DevComponents.DotNetBar.CheckBoxItem
        Me.checkShowWhitespace = New DevComponents.DotNetBar.CheckBoxItem
        Me.checkShowLineEnds = New DevComponents.DotNetBar.CheckBoxItem
        Me.checkAutoCaseCorrect = New DevComponents.DotNetBar.CheckBoxItem
        Me.ItemContainerStartView2 = New DevComponents.DotNetBar.ItemContainer
        Me.checkShowWhitetabs = New DevComponents.DotNetBar.CheckBoxItem
        Me.checkConvertTabsToSpaces = New DevComponents.DotNetBar.CheckBoxItem
        Me.TextTabSize = New DevComponents.DotNetBar.TextBoxItem
        Me.LabelEncoding = New DevComponents.DotNetBar.LabelItem
        Me.ComboBoxEncoding = New DevComponents.DotNetBar.ComboBoxItem
        Me.ItemContainer3 = New DevComponents.DotNetBar.ItemContainer
        Me.LabelItem33 = New DevComponents.DotNetBar.LabelItem
        Me.ButtonChangeFont = New DevComponents.DotNetBar.ButtonItem
        Me.LabelItem18 = New DevComponents.DotNetBar.LabelItem
        Me.LabelItem38 = New DevComponents.DotNetBar.LabelItem
        Me.CheckBoxItem3 = New DevComponents.DotNetBar.CheckBoxItem
        Me.CheckBoxItem10 = New DevComponents.DotNetBar.CheckBoxItem
        Me.CheckUseTemplates = New DevComponents.DotNetBar.CheckBoxItem
        Me.ButtonItemResetTemplates = New DevComponents.DotNetBar.ButtonItem
        Me.ComboItem1 = New DevComponents.Editors.ComboItem
        Me.ComboItem2 = New DevComponents.Editors.ComboItem
        Me.ComboItem3 = New DevComponents.Editors.ComboItem
        Me.ComboItem4 = New DevComponents.Editors.ComboItem
        Me.ComboItem5 = New DevComponents.Editors.ComboItem
        Me.ItemPanelUserSettings = New DevComponents.DotNetBar.ItemPanel
        Me.PanelEx5 = New DevComponents.DotNetBar.PanelEx
        Me.ControlContainerItem5 = New DevComponents.DotNetBar.ControlContainerItem
        Me.LabelItem10 = New DevComponents.DotNetBar.LabelItem
        Me.ItemContainerUserSettings = New DevComponents.DotNetBar.ItemContainer
        Me.optSaveDock = New DevComponents.DotNetBar.CheckBoxItem
        Me.optSaveWindowPosition = New DevComponents.DotNetBar.CheckBoxItem
        Me.optSaveHistory = New DevComponents.DotNetBar.CheckBoxItem
        Me.optSaveAlias = New DevComponents.DotNetBar.CheckBoxItem
        Me.LabelItem15 = New DevComponents.DotNetBar.LabelItem
        Me.ItemContainer1 = New DevComponents.DotNetBar.ItemContainer
        Me.CheckBoxUseProxyServer = New DevComponents.DotNetBar.CheckBoxItem
        Me.ItemContainer2 = New DevComponents.DotNetBar.ItemContainer
        Me.TextBoxProxyAddress = New DevComponents.DotNetBar.TextBoxItem
        Me.TextBoxProxyPort = New DevComponents.DotNetBar.TextBoxItem
        Me.TextBoxProxyUser = New DevComponents.DotNetBar.TextBoxItem
        Me.TextBoxProxyPassword = New DevComponents.DotNetBar.TextBoxItem
        Me.ItemPanelConsole = New DevComponents.DotNetBar.ItemPanel
        Me.PanelEx6 = New DevComponents.DotNetBar.PanelEx
        Me.ControlContainerItem6 = New DevComponents.DotNetBar.ControlContainerItem
        Me.LabelItem12 = New DevComponents.DotNetBar.LabelItem
        Me.ItemContainerConsoleFunctionality = New DevComponents.DotNetBar.ItemContainer
        Me.optQuickEditEnabled = New DevComponents.DotNetBar.CheckBoxItem
        Me.optAllowCtrlCForClip = New DevComponents.DotNetBar.CheckBoxItem
        Me.optEnableFormMove = New DevComponents.DotNetBar.CheckBoxItem
        Me.LabelItem20 = New DevComponents.DotNetBar.LabelItem
        Me.ItemContainerConsoleFont = New DevComponents.DotNetBar.ItemContainer
        Me.LabelItem36 = New DevComponents.DotNetBar.LabelItem
        Me.ButtonItemUpdateConsoleProperties = New DevComponents.DotNetBar.ButtonItem
        Me.SuperTooltip1 = New DevComponents.DotNetBar.SuperTooltip
        Me.CheckBoxExecuteOnEnter = New DevComponents.DotNetBar.CheckBoxItem
        Me.CheckBoxExecuteOnDC = New DevComponents.DotNetBar.CheckBoxItem
        Me.CheckBoxShowExecuteWarning = New DevComponents.DotNetBar.CheckBoxItem
        Me.CheckBoxDownloadNoInfo = New DevComponents.DotNetBar.CheckBoxItem
        Me.optPersistedSnapins = New DevComponents.DotNetBar.CheckBoxItem
        Me.optPersistedModules = New DevComponents.DotNetBar.CheckBoxItem
        Me.CheckBoxUseOutGridView = New DevComponents.DotNetBar.CheckBoxItem
        Me.ItemPanelQuickClick = New DevComponents.DotNetBar.ItemPanel
        Me.PanelEx3 = New DevComponents.DotNetBar.PanelEx
        Me.ControlContainerItem3 = New DevComponents.DotNetBar.ControlContainerItem
        Me.LabelItem24 = New DevComponents.DotNetBar.LabelItem
        Me.ItemContainerQCSecurity = New DevComponents.DotNetBar.ItemContainer
        Me.LabelItem26 = New DevComponents.DotNetBar.LabelItem
        Me.ItemContainerQCDownload = New DevComponents.DotNetBar.ItemContainer
        Me.LabelItem25 = New DevComponents.DotNetBar.LabelItem
        Me.ItemContainerQCMaintenance = New DevComponents.DotNetBar.ItemContainer
        Me.LabelItem37 = New DevComponents.DotNetBar.LabelItem
        Me.ButtonItemResetQCDefault = New DevComponents.DotNetBar.ButtonItem
        Me.LabelItem31 = New DevComponents.DotNetBar.LabelItem
        Me.TabControl1 = New DevComponents.DotNetBar.TabControl
        Me.TabControlPanelCodeComplete = New DevComponents.DotNetBar.TabControlPanel
        Me.TabItemCodeComplete = New DevComponents.DotNetBar.TabItem(Me.components)
        Me.TabControlPanelStartup = New DevComponents.DotNetBar.TabControlPanel
        Me.TabItemStartup = New DevComponents.DotNetBar.TabItem(Me.components)
        Me.TabControlPanelEditor = New DevComponents.DotNetBar.TabControlPanel
        Me.TabItemEditor = New DevComponents.DotNetBar.TabItem(Me.components)
        Me.TabControlPanelResources = New DevComponents.DotNetBar.TabControlPanel
        Me.ItemPanel5 = New DevComponents.DotNetBar.ItemPanel
        Me.OptionResources1 = New PSP.MainApp.Form.optionResources
        Me.PanelEx7 = New DevComponents.DotNetBar.PanelEx
        Me.TabItemResources = New DevComponents.DotNetBar.TabItem(Me.components)
        Me.TabControlPanelConsole = New DevComponents.DotNetBar.TabControlPanel
        Me.TabItemConsole = New DevComponents.DotNetBar.TabItem(Me.components)
        Me.TabControlPanelQuickClick = New DevComponents.DotNetBar.TabControlPanel
        Me.TabItemQuickClick = New DevComponents.DotNetBar.TabItem(Me.components)
        Me.TabControlPanelUserSettings = New DevComponents.DotNetBar.TabControlPanel
        Me.TabItemUserSettings = New DevComponents.DotNetBar.TabItem(Me.components)
        Me.TabControlPanelEmail = New DevComponents.DotNetBar.TabControlPanel
        Me.ItemPanel2 = New DevComponents.DotNetBar.ItemPanel
        Me.ControlSMTPEmailConfig1 = New PSP.controlSMTPEmailConfig
        Me.PanelEx8 = New DevComponents.DotNetBar.PanelEx
        Me.ControlContainerItem8 = New DevComponents.DotNetBar.ControlContainerItem
        Me.TabItemEmail = New DevComponents.DotNetBar.TabItem(Me.components)
        Me.TabControlPanel1 = New DevComponents.DotNetBar.TabControlPanel
        Me.ItemPanelSharing = New DevComponents.DotNetBar.ItemPanel
        Me.PanelExSharing = New DevComponents.DotNetBar.PanelEx
        Me.ControlContainerItem9 = New DevComponents.DotNetBar.ControlContainerItem
        Me.LabelItem27 = New DevComponents.DotNetBar.LabelItem
        Me.ItemContainerCollaborationShared = New DevComponents.DotNetBar.ItemContainer
        Me.TextBoxItemShareDir = New DevComponents.DotNetBar.TextBoxItem
        Me.ButtonItemBrowseShare = New DevComponents.DotNetBar.ButtonItem
        Me.TabItemSharing = New DevComponents.DotNetBar.TabItem(Me.components)
        Me.TabControlPanel2 = New DevComponents.DotNetBar.TabControlPanel
        Me.ItemPanel3 = New DevComponents.DotNetBar.ItemPanel
        Me.PanelEx9 = New DevComponents.DotNetBar.PanelEx
        Me.ControlContainerItem11 = New DevComponents.DotNetBar.ControlContainerItem
        Me.LabelItem7 = New DevComponents.DotNetBar.LabelItem
        Me.ItemContainer14 = New DevComponents.DotNetBar.ItemContainer
        Me.LabelItem42 = New DevComponents.DotNetBar.LabelItem
        Me.ItemContainer4 = New DevComponents.DotNetBar.ItemContainer
        Me.ComboBoxItemSCCList = New DevComponents.DotNetBar.ComboBoxItem
        Me.TabItemSCC = New DevComponents.DotNetBar.TabItem(Me.components)
        Me.ControlContainerItem10 = New DevComponents.DotNetBar.ControlContainerItem
        Me.LabelItem23 = New DevComponents.DotNetBar.LabelItem
        Me.ControlContainerItem7 = New DevComponents.DotNetBar.ControlContainerItem
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog
        Me.FontDialog1 = New System.Windows.Forms.FontDialog
        Me.TabItem1 = New DevComponents.DotNetBar.TabItem(Me.components)
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.ItemPanelIntellisense.SuspendLayout()
        Me.ItemPanelStartup.SuspendLayout()
        Me.ItemPanelAppearance.SuspendLayout()
        Me.ItemPanelUserSettings.SuspendLayout()
        Me.ItemPanelConsole.SuspendLayout()
        Me.ItemPanelQuickClick.SuspendLayout()
        CType(Me.TabControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabControl1.SuspendLayout()
        Me.TabControlPanelCodeComplete.SuspendLayout()
        Me.TabControlPanelStartup.SuspendLayout()
        Me.TabControlPanelEditor.SuspendLayout()
        Me.TabControlPanelResources.SuspendLayout()
        Me.ItemPanel5.SuspendLayout()
        Me.TabControlPanelConsole.SuspendLayout()
        Me.TabControlPanelQuickClick.SuspendLayout()
        Me.TabControlPanelUserSettings.SuspendLayout()
        Me.TabControlPanelEmail.SuspendLayout()
        Me.ItemPanel2.SuspendLayout()
        Me.TabControlPanel1.SuspendLayout()
        Me.ItemPanelSharing.SuspendLayout()
        Me.TabControlPanel2.SuspendLayout()
        Me.ItemPanel3.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'OK_Button
        '
        resources.ApplyResources(Me.OK_Button, "OK_Button")
        Me.OK_Button.Name = "OK_Button"
        '
        'Cancel_Button
        '
        resources.ApplyResources(Me.Cancel_Button, "Cancel_Button")
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Name = "Cancel_Button"
        '
        'ItemPanel1
        '
        '
        '
        '
        Me.ItemPanel1.BackgroundStyle.BackColor = System.Drawing.Color.White
        Me.ItemPanel1.BackgroundStyle.BorderBottom = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ItemPanel1.BackgroundStyle.BorderBottomWidth = 3
        Me.ItemPanel1.BackgroundStyle.BorderColor = System.Drawing.Color.FromArgb(CType(CType(127, Byte), Integer), CType(CType(157, Byte), Integer), CType(CType(185, Byte), Integer))
        Me.ItemPanel1.BackgroundStyle.BorderLeft = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ItemPanel1.BackgroundStyle.BorderLeftWidth = 1
        Me.ItemPanel1.BackgroundStyle.BorderRight = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ItemPanel1.BackgroundStyle.BorderRightWidth = 1
        Me.ItemPanel1.BackgroundStyle.BorderTop = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ItemPanel1.BackgroundStyle.BorderTopWidth = 1
        Me.ItemPanel1.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ItemPanel1.BackgroundStyle.PaddingBottom = 1
        Me.ItemPanel1.BackgroundStyle.PaddingLeft = 1
        Me.ItemPanel1.BackgroundStyle.PaddingRight = 1
        Me.ItemPanel1.BackgroundStyle.PaddingTop = 1
        Me.ItemPanel1.ContainerControlProcessDialogKey = True
        Me.ItemPanel1.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ButtonItemStartup, Me.ButtonItemAutoCompletion, Me.ButtonItemConsole, Me.ButtonItemEditor, Me.ButtonItemUserSettings, Me.ButtonItemQuickClickLibrary, Me.ButtonItemEmail, Me.ButtonItemSharing, Me.ButtonItemSourceControl, Me.ButtonItemResources})
        Me.ItemPanel1.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.ItemPanel1.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        resources.ApplyResources(Me.ItemPanel1, "ItemPanel1")
        Me.ItemPanel1.Name = "ItemPanel1"
        '
        'ButtonItemStartup
        '
        Me.ButtonItemStartup.Checked = True
        Me.ButtonItemStartup.Name = "ButtonItemStartup"
        Me.ButtonItemStartup.OptionGroup = "mainselect"
        resources.ApplyResources(Me.ButtonItemStartup, "ButtonItemStartup")
        '
        'ButtonItemAutoCompletion
        '
        Me.ButtonItemAutoCompletion.Name = "ButtonItemAutoCompletion"
        Me.ButtonItemAutoCompletion.OptionGroup = "mainselect"
        resources.ApplyResources(Me.ButtonItemAutoCompletion, "ButtonItemAutoCompletion")
        '
        'ButtonItemConsole
        '
        Me.ButtonItemConsole.Name = "ButtonItemConsole"
        Me.ButtonItemConsole.OptionGroup = "mainselect"
        resources.ApplyResources(Me.ButtonItemConsole, "ButtonItemConsole")
        '
        'ButtonItemEditor
        '
        Me.ButtonItemEditor.Name = "ButtonItemEditor"
        Me.ButtonItemEditor.OptionGroup = "mainselect"
        resources.ApplyResources(Me.ButtonItemEditor, "ButtonItemEditor")
        '
        'ButtonItemUserSettings
        '
        Me.ButtonItemUserSettings.Name = "ButtonItemUserSettings"
        Me.ButtonItemUserSettings.OptionGroup = "mainselect"
        resources.ApplyResources(Me.ButtonItemUserSettings, "ButtonItemUserSettings")
        '
        'ButtonItemQuickClickLibrary
        '
        Me.ButtonItemQuickClickLibrary.Name = "ButtonItemQuickClickLibrary"
        Me.ButtonItemQuickClickLibrary.OptionGroup = "mainselect"
        resources.ApplyResources(Me.ButtonItemQuickClickLibrary, "ButtonItemQuickClickLibrary")
        '
        'ButtonItemEmail
        '
        Me.ButtonItemEmail.Name = "ButtonItemEmail"
        Me.ButtonItemEmail.OptionGroup = "mainselect"
        resources.ApplyResources(Me.ButtonItemEmail, "ButtonItemEmail")
        '
        'ButtonItemSharing
        '
        Me.ButtonItemSharing.Name = "ButtonItemSharing"
        Me.ButtonItemSharing.OptionGroup = "mainselect"
        resources.ApplyResources(Me.ButtonItemSharing, "ButtonItemSharing")
        '
        'ButtonItemSourceControl
        '
        Me.ButtonItemSourceControl.Name = "ButtonItemSourceControl"
        Me.ButtonItemSourceControl.OptionGroup = "mainselect"
        resources.ApplyResources(Me.ButtonItemSourceControl, "ButtonItemSourceControl")
        '
        'ButtonItemResources
        '
        Me.ButtonItemResources.Name = "ButtonItemResources"
        Me.ButtonItemResources.OptionGroup = "mainselect"
        resources.ApplyResources(Me.ButtonItemResources, "ButtonItemResources")
        '
        'ItemPanelIntellisense
        '
        Me.ItemPanelIntellisense.BackColor = System.Drawing.SystemColors.Control
        '
        '
        '
        Me.ItemPanelIntellisense.BackgroundStyle.BackColor = System.Drawing.Color.White
        Me.ItemPanelIntellisense.BackgroundStyle.BorderBottom = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ItemPanelIntellisense.BackgroundStyle.BorderBottomWidth = 1
        Me.ItemPanelIntellisense.BackgroundStyle.BorderColor = System.Drawing.Color.FromArgb(CType(CType(127, Byte), Integer), CType(CType(157, Byte), Integer), CType(CType(185, Byte), Integer))
        Me.ItemPanelIntellisense.BackgroundStyle.BorderLeft = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ItemPanelIntellisense.BackgroundStyle.BorderLeftWidth = 1
        Me.ItemPanelIntellisense.BackgroundStyle.BorderRight = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ItemPanelIntellisense.BackgroundStyle.BorderRightWidth = 1
        Me.ItemPanelIntellisense.BackgroundStyle.BorderTop = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ItemPanelIntellisense.BackgroundStyle.BorderTopWidth = 1
        Me.ItemPanelIntellisense.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ItemPanelIntellisense.BackgroundStyle.PaddingBottom = 1
        Me.ItemPanelIntellisense.BackgroundStyle.PaddingLeft = 1
        Me.ItemPanelIntellisense.BackgroundStyle.PaddingRight = 1
        Me.ItemPanelIntellisense.BackgroundStyle.PaddingTop = 1
        Me.ItemPanelIntellisense.ContainerControlProcessDialogKey = True
        Me.ItemPanelIntellisense.Controls.Add(Me.PanelEx1)
        resources.ApplyResources(Me.ItemPanelIntellisense, "ItemPanelIntellisense")
        Me.ItemPanelIntellisense.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ControlContainerItem1, Me.LabelItem2, Me.ItemContainerCodeCompletionOptions, Me.LabelItem13, Me.ItemContainerCodeCompletionBehavior, Me.LabelItem9, Me.ItemContainerBlackWhiteLists})
        Me.ItemPanelIntellisense.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.ItemPanelIntellisense.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.ItemPanelIntellisense.Name = "ItemPanelIntellisense"
        '
        'PanelEx1
        '
        resources.ApplyResources(Me.PanelEx1, "PanelEx1")
        Me.PanelEx1.CanvasColor = System.Drawing.SystemColors.Control
        Me.PanelEx1.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.PanelEx1.Name = "PanelEx1"
        Me.PanelEx1.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.PanelEx1.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        Me.PanelEx1.Style.BackColor2.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground2
        Me.PanelEx1.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.PanelEx1.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.PanelEx1.Style.BorderSide = DevComponents.DotNetBar.eBorderSide.None
        Me.PanelEx1.Style.BorderWidth = 0
        Me.PanelEx1.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.PanelEx1.Style.GradientAngle = 45
        '
        'ControlContainerItem1
        '
        Me.ControlContainerItem1.AllowItemResize = False
        Me.ControlContainerItem1.Control = Me.PanelEx1
        Me.ControlContainerItem1.MenuVisibility = DevComponents.DotNetBar.eMenuVisibility.VisibleAlways
        Me.ControlContainerItem1.Name = "ControlContainerItem1"
        '
        'LabelItem2
        '
        Me.LabelItem2.BackColor = System.Drawing.Color.FromArgb(CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer))
        Me.LabelItem2.BorderSide = DevComponents.DotNetBar.eBorderSide.Bottom
        Me.LabelItem2.BorderType = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.LabelItem2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelItem2.Name = "LabelItem2"
        Me.LabelItem2.PaddingBottom = 1
        Me.LabelItem2.PaddingLeft = 3
        Me.LabelItem2.PaddingRight = 3
        Me.LabelItem2.PaddingTop = 1
        Me.LabelItem2.SingleLineColor = System.Drawing.Color.FromArgb(CType(CType(197, Byte), Integer), CType(CType(197, Byte), Integer), CType(CType(197, Byte), Integer))
        resources.ApplyResources(Me.LabelItem2, "LabelItem2")
        '
        'ItemContainerCodeCompletionOptions
        '
        '
        '
        '
        Me.ItemContainerCodeCompletionOptions.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ItemContainerCodeCompletionOptions.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.ItemContainerCodeCompletionOptions.MultiLine = True
        Me.ItemContainerCodeCompletionOptions.Name = "ItemContainerCodeCompletionOptions"
        Me.ItemContainerCodeCompletionOptions.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.optAutoIntellisense})
        '
        '
        '
        Me.ItemContainerCodeCompletionOptions.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'optAutoIntellisense
        '
        Me.optAutoIntellisense.Name = "optAutoIntellisense"
        Me.SuperTooltip1.SetSuperTooltip(Me.optAutoIntellisense, New DevComponents.DotNetBar.SuperTooltipInfo(resources.GetString("optAutoIntellisense.SuperTooltip"), My.Resources.Messages.txtTrial1, resources.GetString("optAutoIntellisense.SuperTooltip1"), My.Resources.Resources.about, CType(resources.GetObject("optAutoIntellisense.SuperTooltip2"), System.Drawing.Image), CType(resources.GetObject("optAutoIntellisense.SuperTooltip3"), DevComponents.DotNetBar.eTooltipColor), CType(resources.GetObject("optAutoIntellisense.SuperTooltip4"), Boolean), CType(resources.GetObject("optAutoIntellisense.SuperTooltip5"), Boolean), CType(resources.GetObject("optAutoIntellisense.SuperTooltip6"), System.Drawing.Size)))
        resources.ApplyResources(Me.optAutoIntellisense, "optAutoIntellisense")
        '
        'LabelItem13
        '
        Me.LabelItem13.BackColor = System.Drawing.Color.FromArgb(CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer))
        Me.LabelItem13.BorderSide = DevComponents.DotNetBar.eBorderSide.Bottom
        Me.LabelItem13.BorderType = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.LabelItem13.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelItem13.Name = "LabelItem13"
        Me.LabelItem13.PaddingBottom = 1
        Me.LabelItem13.PaddingLeft = 3
        Me.LabelItem13.PaddingRight = 3
        Me.LabelItem13.PaddingTop = 1
        Me.LabelItem13.SingleLineColor = System.Drawing.Color.FromArgb(CType(CType(197, Byte), Integer), CType(CType(197, Byte), Integer), CType(CType(197, Byte), Integer))
        resources.ApplyResources(Me.LabelItem13, "LabelItem13")
        '
        'ItemContainerCodeCompletionBehavior
        '
        '
        '
        '
        Me.ItemContainerCodeCompletionBehavior.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ItemContainerCodeCompletionBehavior.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.ItemContainerCodeCompletionBehavior.MultiLine = True
        Me.ItemContainerCodeCompletionBehavior.Name = "ItemContainerCodeCompletionBehavior"
        Me.ItemContainerCodeCompletionBehavior.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.optDiscardMode_All, Me.optDiscardMode_Space, Me.optDiscardMode_None})
        '
        '
        '
        Me.ItemContainerCodeCompletionBehavior.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'optDiscardMode_All
        '
        Me.optDiscardMode_All.CheckBoxStyle = DevComponents.DotNetBar.eCheckBoxStyle.RadioButton
        Me.optDiscardMode_All.Name = "optDiscardMode_All"
        Me.SuperTooltip1.SetSuperTooltip(Me.optDiscardMode_All, New DevComponents.DotNetBar.SuperTooltipInfo(resources.GetString("optDiscardMode_All.SuperTooltip"), My.Resources.Messages.txtTrial1, resources.GetString("optDiscardMode_All.SuperTooltip1"), My.Resources.Resources.about, CType(resources.GetObject("optDiscardMode_All.SuperTooltip2"), System.Drawing.Image), CType(resources.GetObject("optDiscardMode_All.SuperTooltip3"), DevComponents.DotNetBar.eTooltipColor), CType(resources.GetObject("optDiscardMode_All.SuperTooltip4"), Boolean), CType(resources.GetObject("optDiscardMode_All.SuperTooltip5"), Boolean), CType(resources.GetObject("optDiscardMode_All.SuperTooltip6"), System.Drawing.Size)))
        resources.ApplyResources(Me.optDiscardMode_All, "optDiscardMode_All")
        '
        'optDiscardMode_Space
        '
        Me.optDiscardMode_Space.CheckBoxStyle = DevComponents.DotNetBar.eCheckBoxStyle.RadioButton
        Me.optDiscardMode_Space.Name = "optDiscardMode_Space"
        Me.SuperTooltip1.SetSuperTooltip(Me.optDiscardMode_Space, New DevComponents.DotNetBar.SuperTooltipInfo(resources.GetString("optDiscardMode_Space.SuperTooltip"), My.Resources.Messages.txtTrial1, resources.GetString("optDiscardMode_Space.SuperTooltip1"), My.Resources.Resources.about, CType(resources.GetObject("optDiscardMode_Space.SuperTooltip2"), System.Drawing.Image), CType(resources.GetObject("optDiscardMode_Space.SuperTooltip3"), DevComponents.DotNetBar.eTooltipColor), CType(resources.GetObject("optDiscardMode_Space.SuperTooltip4"), Boolean), CType(resources.GetObject("optDiscardMode_Space.SuperTooltip5"), Boolean), CType(resources.GetObject("optDiscardMode_Space.SuperTooltip6"), System.Drawing.Size)))
        resources.ApplyResources(Me.optDiscardMode_Space, "optDiscardMode_Space")
        '
        'optDiscardMode_None
        '
        Me.optDiscardMode_None.CheckBoxStyle = DevComponents.DotNetBar.eCheckBoxStyle.RadioButton
        Me.optDiscardMode_None.Name = "optDiscardMode_None"
        Me.SuperTooltip1.SetSuperTooltip(Me.optDiscardMode_None, New DevComponents.DotNetBar.SuperTooltipInfo(resources.GetString("optDiscardMode_None.SuperTooltip"), My.Resources.Messages.txtTrial1, resources.GetString("optDiscardMode_None.SuperTooltip1"), My.Resources.Resources.about, CType(resources.GetObject("optDiscardMode_None.SuperTooltip2"), System.Drawing.Image), CType(resources.GetObject("optDiscardMode_None.SuperTooltip3"), DevComponents.DotNetBar.eTooltipColor), CType(resources.GetObject("optDiscardMode_None.SuperTooltip4"), Boolean), CType(resources.GetObject("optDiscardMode_None.SuperTooltip5"), Boolean), CType(resources.GetObject("optDiscardMode_None.SuperTooltip6"), System.Drawing.Size)))
        resources.ApplyResources(Me.optDiscardMode_None, "optDiscardMode_None")
        '
        'LabelItem9
        '
        Me.LabelItem9.BackColor = System.Drawing.Color.FromArgb(CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer))
        Me.LabelItem9.BorderSide = DevComponents.DotNetBar.eBorderSide.Bottom
        Me.LabelItem9.BorderType = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.LabelItem9.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelItem9.Name = "LabelItem9"
        Me.LabelItem9.PaddingBottom = 1
        Me.LabelItem9.PaddingLeft = 3
        Me.LabelItem9.PaddingRight = 3
        Me.LabelItem9.PaddingTop = 1
        Me.LabelItem9.SingleLineColor = System.Drawing.Color.FromArgb(CType(CType(197, Byte), Integer), CType(CType(197, Byte), Integer), CType(CType(197, Byte), Integer))
        resources.ApplyResources(Me.LabelItem9, "LabelItem9")
        '
        'ItemContainerBlackWhiteLists
        '
        '
        '
        '
        Me.ItemContainerBlackWhiteLists.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ItemContainerBlackWhiteLists.Name = "ItemContainerBlackWhiteLists"
        Me.ItemContainerBlackWhiteLists.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.LabelItem35, Me.ButtonItemUpdateBWLists})
        '
        '
        '
        Me.ItemContainerBlackWhiteLists.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'LabelItem35
        '
        Me.LabelItem35.Name = "LabelItem35"
        resources.ApplyResources(Me.LabelItem35, "LabelItem35")
        '
        'ButtonItemUpdateBWLists
        '
        Me.ButtonItemUpdateBWLists.FontBold = True
        Me.ButtonItemUpdateBWLists.HotFontBold = True
        Me.ButtonItemUpdateBWLists.Name = "ButtonItemUpdateBWLists"
        Me.SuperTooltip1.SetSuperTooltip(Me.ButtonItemUpdateBWLists, New DevComponents.DotNetBar.SuperTooltipInfo(resources.GetString("ButtonItemUpdateBWLists.SuperTooltip"), My.Resources.Messages.txtTrial1, resources.GetString("ButtonItemUpdateBWLists.SuperTooltip1"), My.Resources.Resources.about, CType(resources.GetObject("ButtonItemUpdateBWLists.SuperTooltip2"), System.Drawing.Image), CType(resources.GetObject("ButtonItemUpdateBWLists.SuperTooltip3"), DevComponents.DotNetBar.eTooltipColor), CType(resources.GetObject("ButtonItemUpdateBWLists.SuperTooltip4"), Boolean), CType(resources.GetObject("ButtonItemUpdateBWLists.SuperTooltip5"), Boolean), CType(resources.GetObject("ButtonItemUpdateBWLists.SuperTooltip6"), System.Drawing.Size)))
        resources.ApplyResources(Me.ButtonItemUpdateBWLists, "ButtonItemUpdateBWLists")
        '
        'ItemPanelStartup
        '
        '
        '
        '
        Me.ItemPanelStartup.BackgroundStyle.BackColor = System.Drawing.Color.White
        Me.ItemPanelStartup.BackgroundStyle.BorderBottom = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ItemPanelStartup.BackgroundStyle.BorderBottomWidth = 1
        Me.ItemPanelStartup.BackgroundStyle.BorderColor = System.Drawing.Color.FromArgb(CType(CType(127, Byte), Integer), CType(CType(157, Byte), Integer), CType(CType(185, Byte), Integer))
        Me.ItemPanelStartup.BackgroundStyle.BorderLeft = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ItemPanelStartup.BackgroundStyle.BorderLeftWidth = 1
        Me.ItemPanelStartup.BackgroundStyle.BorderRight = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ItemPanelStartup.BackgroundStyle.BorderRightWidth = 1
        Me.ItemPanelStartup.BackgroundStyle.BorderTop = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ItemPanelStartup.BackgroundStyle.BorderTopWidth = 1
        Me.ItemPanelStartup.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ItemPanelStartup.BackgroundStyle.PaddingBottom = 1
        Me.ItemPanelStartup.BackgroundStyle.PaddingLeft = 1
        Me.ItemPanelStartup.BackgroundStyle.PaddingRight = 1
        Me.ItemPanelStartup.BackgroundStyle.PaddingTop = 1
        Me.ItemPanelStartup.ContainerControlProcessDialogKey = True
        Me.ItemPanelStartup.Controls.Add(Me.PanelEx4)
        resources.ApplyResources(Me.ItemPanelStartup, "ItemPanelStartup")
        Me.ItemPanelStartup.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ControlContainerItem4, Me.LabelItem4, Me.ItemContainerTasksAtStartup, Me.LabelItem5, Me.ItemContainerTasksAtShutdown, Me.LabelItem14, Me.ItemContainerStartupAssociateFiles, Me.ItemContainer5})
        Me.ItemPanelStartup.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.ItemPanelStartup.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.ItemPanelStartup.Name = "ItemPanelStartup"
        '
        'PanelEx4
        '
        resources.ApplyResources(Me.PanelEx4, "PanelEx4")
        Me.PanelEx4.CanvasColor = System.Drawing.SystemColors.Control
        Me.PanelEx4.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.PanelEx4.Name = "PanelEx4"
        Me.PanelEx4.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.PanelEx4.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        Me.PanelEx4.Style.BackColor2.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground2
        Me.PanelEx4.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.PanelEx4.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.PanelEx4.Style.BorderSide = DevComponents.DotNetBar.eBorderSide.None
        Me.PanelEx4.Style.BorderWidth = 0
        Me.PanelEx4.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.PanelEx4.Style.GradientAngle = 45
        '
        'ControlContainerItem4
        '
        Me.ControlContainerItem4.AllowItemResize = False
        Me.ControlContainerItem4.Control = Me.PanelEx4
        Me.ControlContainerItem4.MenuVisibility = DevComponents.DotNetBar.eMenuVisibility.VisibleAlways
        Me.ControlContainerItem4.Name = "ControlContainerItem4"
        '
        'LabelItem4
        '
        Me.LabelItem4.BackColor = System.Drawing.Color.FromArgb(CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer))
        Me.LabelItem4.BorderSide = DevComponents.DotNetBar.eBorderSide.Bottom
        Me.LabelItem4.BorderType = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.LabelItem4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelItem4.Name = "LabelItem4"
        Me.LabelItem4.PaddingBottom = 1
        Me.LabelItem4.PaddingLeft = 3
        Me.LabelItem4.PaddingRight = 3
        Me.LabelItem4.PaddingTop = 1
        Me.LabelItem4.SingleLineColor = System.Drawing.Color.FromArgb(CType(CType(197, Byte), Integer), CType(CType(197, Byte), Integer), CType(CType(197, Byte), Integer))
        resources.ApplyResources(Me.LabelItem4, "LabelItem4")
        '
        'ItemContainerTasksAtStartup
        '
        '
        '
        '
        Me.ItemContainerTasksAtStartup.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ItemContainerTasksAtStartup.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.ItemContainerTasksAtStartup.MultiLine = True
        Me.ItemContainerTasksAtStartup.Name = "ItemContainerTasksAtStartup"
        Me.ItemContainerTasksAtStartup.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.optLoadSettings, Me.optEnableShiftOverride, Me.optAutoSizeHorizontal, Me.optStartMiniMode, Me.optTestExecutionPolicy, Me.optCrossScriptDebuging, Me.optOpenPreviouslyOpenedDocs, Me.optEvaluateCacheData})
        '
        '
        '
        Me.ItemContainerTasksAtStartup.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'optLoadSettings
        '
        Me.optLoadSettings.Name = "optLoadSettings"
        Me.SuperTooltip1.SetSuperTooltip(Me.optLoadSettings, New DevComponents.DotNetBar.SuperTooltipInfo(resources.GetString("optLoadSettings.SuperTooltip"), My.Resources.Messages.txtTrial1, resources.GetString("optLoadSettings.SuperTooltip1"), My.Resources.Resources.about, CType(resources.GetObject("optLoadSettings.SuperTooltip2"), System.Drawing.Image), CType(resources.GetObject("optLoadSettings.SuperTooltip3"), DevComponents.DotNetBar.eTooltipColor), CType(resources.GetObject("optLoadSettings.SuperTooltip4"), Boolean), CType(resources.GetObject("optLoadSettings.SuperTooltip5"), Boolean), CType(resources.GetObject("optLoadSettings.SuperTooltip6"), System.Drawing.Size)))
        resources.ApplyResources(Me.optLoadSettings, "optLoadSettings")
        '
        'optEnableShiftOverride
        '
        Me.optEnableShiftOverride.Name = "optEnableShiftOverride"
        resources.ApplyResources(Me.optEnableShiftOverride, "optEnableShiftOverride")
        Me.optEnableShiftOverride.Visible = False
        '
        'optAutoSizeHorizontal
        '
        Me.optAutoSizeHorizontal.Name = "optAutoSizeHorizontal"
        Me.SuperTooltip1.SetSuperTooltip(Me.optAutoSizeHorizontal, New DevComponents.DotNetBar.SuperTooltipInfo(resources.GetString("optAutoSizeHorizontal.SuperTooltip"), My.Resources.Messages.txtTrial1, resources.GetString("optAutoSizeHorizontal.SuperTooltip1"), My.Resources.Resources.about, CType(resources.GetObject("optAutoSizeHorizontal.SuperTooltip2"), System.Drawing.Image), CType(resources.GetObject("optAutoSizeHorizontal.SuperTooltip3"), DevComponents.DotNetBar.eTooltipColor), CType(resources.GetObject("optAutoSizeHorizontal.SuperTooltip4"), Boolean), CType(resources.GetObject("optAutoSizeHorizontal.SuperTooltip5"), Boolean), CType(resources.GetObject("optAutoSizeHorizontal.SuperTooltip6"), System.Drawing.Size)))
        resources.ApplyResources(Me.optAutoSizeHorizontal, "optAutoSizeHorizontal")
        '
        'optStartMiniMode
        '
        Me.optStartMiniMode.Name = "optStartMiniMode"
        Me.SuperTooltip1.SetSuperTooltip(Me.optStartMiniMode, New DevComponents.DotNetBar.SuperTooltipInfo(resources.GetString("optStartMiniMode.SuperTooltip"), My.Resources.Messages.txtTrial1, resources.GetString("optStartMiniMode.SuperTooltip1"), My.Resources.Resources.about, CType(resources.GetObject("optStartMiniMode.SuperTooltip2"), System.Drawing.Image), CType(resources.GetObject("optStartMiniMode.SuperTooltip3"), DevComponents.DotNetBar.eTooltipColor), CType(resources.GetObject("optStartMiniMode.SuperTooltip4"), Boolean), CType(resources.GetObject("optStartMiniMode.SuperTooltip5"), Boolean), CType(resources.GetObject("optStartMiniMode.SuperTooltip6"), System.Drawing.Size)))
        resources.ApplyResources(Me.optStartMiniMode, "optStartMiniMode")
        '
        'optTestExecutionPolicy
        '
        Me.optTestExecutionPolicy.Name = "optTestExecutionPolicy"
        Me.SuperTooltip1.SetSuperTooltip(Me.optTestExecutionPolicy, New DevComponents.DotNetBar.SuperTooltipInfo(resources.GetString("optTestExecutionPolicy.SuperTooltip"), My.Resources.Messages.txtTrial1, resources.GetString("optTestExecutionPolicy.SuperTooltip1"), My.Resources.Resources.about, CType(resources.GetObject("optTestExecutionPolicy.SuperTooltip2"), System.Drawing.Image), CType(resources.GetObject("optTestExecutionPolicy.SuperTooltip3"), DevComponents.DotNetBar.eTooltipColor), CType(resources.GetObject("optTestExecutionPolicy.SuperTooltip4"), Boolean), CType(resources.GetObject("optTestExecutionPolicy.SuperTooltip5"), Boolean), CType(resources.GetObject("optTestExecutionPolicy.SuperTooltip6"), System.Drawing.Size)))
        resources.ApplyResources(Me.optTestExecutionPolicy, "optTestExecutionPolicy")
        '
        'optCrossScriptDebuging
        '
        Me.optCrossScriptDebuging.Name = "optCrossScriptDebuging"
        Me.SuperTooltip1.SetSuperTooltip(Me.optCrossScriptDebuging, New DevComponents.DotNetBar.SuperTooltipInfo(resources.GetString("optCrossScriptDebuging.SuperTooltip"), My.Resources.Messages.txtTrial1, resources.GetString("optCrossScriptDebuging.SuperTooltip1"), CType(resources.GetObject("optCrossScriptDebuging.SuperTooltip2"), System.Drawing.Image), CType(resources.GetObject("optCrossScriptDebuging.SuperTooltip3"), System.Drawing.Image), CType(resources.GetObject("optCrossScriptDebuging.SuperTooltip4"), DevComponents.DotNetBar.eTooltipColor)))
        resources.ApplyResources(Me.optCrossScriptDebuging, "optCrossScriptDebuging")
        '
        'optOpenPreviouslyOpenedDocs
        '
        Me.optOpenPreviouslyOpenedDocs.Name = "optOpenPreviouslyOpenedDocs"
        Me.SuperTooltip1.SetSuperTooltip(Me.optOpenPreviouslyOpenedDocs, New DevComponents.DotNetBar.SuperTooltipInfo(resources.GetString("optOpenPreviouslyOpenedDocs.SuperTooltip"), My.Resources.Messages.txtTrial1, resources.GetString("optOpenPreviouslyOpenedDocs.SuperTooltip1"), CType(resources.GetObject("optOpenPreviouslyOpenedDocs.SuperTooltip2"), System.Drawing.Image), CType(resources.GetObject("optOpenPreviouslyOpenedDocs.SuperTooltip3"), System.Drawing.Image), CType(resources.GetObject("optOpenPreviouslyOpenedDocs.SuperTooltip4"), DevComponents.DotNetBar.eTooltipColor), CType(resources.GetObject("optOpenPreviouslyOpenedDocs.SuperTooltip5"), Boolean), CType(resources.GetObject("optOpenPreviouslyOpenedDocs.SuperTooltip6"), Boolean), CType(resources.GetObject("optOpenPreviouslyOpenedDocs.SuperTooltip7"), System.Drawing.Size)))
        resources.ApplyResources(Me.optOpenPreviouslyOpenedDocs, "optOpenPreviouslyOpenedDocs")
        '
        'optEvaluateCacheData
        '
        Me.optEvaluateCacheData.Name = "optEvaluateCacheData"
        Me.SuperTooltip1.SetSuperTooltip(Me.optEvaluateCacheData, New DevComponents.DotNetBar.SuperTooltipInfo(resources.GetString("optEvaluateCacheData.SuperTooltip"), My.Resources.Messages.txtTrial1, resources.GetString("optEvaluateCacheData.SuperTooltip1"), CType(resources.GetObject("optEvaluateCacheData.SuperTooltip2"), System.Drawing.Image), CType(resources.GetObject("optEvaluateCacheData.SuperTooltip3"), System.Drawing.Image), CType(resources.GetObject("optEvaluateCacheData.SuperTooltip4"), DevComponents.DotNetBar.eTooltipColor), CType(resources.GetObject("optEvaluateCacheData.SuperTooltip5"), Boolean), CType(resources.GetObject("optEvaluateCacheData.SuperTooltip6"), Boolean), CType(resources.GetObject("optEvaluateCacheData.SuperTooltip7"), System.Drawing.Size)))
        resources.ApplyResources(Me.optEvaluateCacheData, "optEvaluateCacheData")
        '
        'LabelItem5
        '
        Me.LabelItem5.BackColor = System.Drawing.Color.FromArgb(CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer))
        Me.LabelItem5.BorderSide = DevComponents.DotNetBar.eBorderSide.Bottom
        Me.LabelItem5.BorderType = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.LabelItem5.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelItem5.Name = "LabelItem5"
        Me.LabelItem5.PaddingBottom = 1
        Me.LabelItem5.PaddingLeft = 3
        Me.LabelItem5.PaddingRight = 3
        Me.LabelItem5.PaddingTop = 1
        Me.LabelItem5.SingleLineColor = System.Drawing.Color.FromArgb(CType(CType(197, Byte), Integer), CType(CType(197, Byte), Integer), CType(CType(197, Byte), Integer))
        resources.ApplyResources(Me.LabelItem5, "LabelItem5")
        '
        'ItemContainerTasksAtShutdown
        '
        '
        '
        '
        Me.ItemContainerTasksAtShutdown.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ItemContainerTasksAtShutdown.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.ItemContainerTasksAtShutdown.MultiLine = True
        Me.ItemContainerTasksAtShutdown.Name = "ItemContainerTasksAtShutdown"
        Me.ItemContainerTasksAtShutdown.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.optSaveSettings})
        '
        '
        '
        Me.ItemContainerTasksAtShutdown.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'optSaveSettings
        '
        Me.optSaveSettings.Name = "optSaveSettings"
        Me.SuperTooltip1.SetSuperTooltip(Me.optSaveSettings, New DevComponents.DotNetBar.SuperTooltipInfo(resources.GetString("optSaveSettings.SuperTooltip"), My.Resources.Messages.txtTrial1, resources.GetString("optSaveSettings.SuperTooltip1"), My.Resources.Resources.about, CType(resources.GetObject("optSaveSettings.SuperTooltip2"), System.Drawing.Image), CType(resources.GetObject("optSaveSettings.SuperTooltip3"), DevComponents.DotNetBar.eTooltipColor), CType(resources.GetObject("optSaveSettings.SuperTooltip4"), Boolean), CType(resources.GetObject("optSaveSettings.SuperTooltip5"), Boolean), CType(resources.GetObject("optSaveSettings.SuperTooltip6"), System.Drawing.Size)))
        resources.ApplyResources(Me.optSaveSettings, "optSaveSettings")
        '
        'LabelItem14
        '
        Me.LabelItem14.BackColor = System.Drawing.Color.FromArgb(CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer))
        Me.LabelItem14.BorderSide = DevComponents.DotNetBar.eBorderSide.Bottom
        Me.LabelItem14.BorderType = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.LabelItem14.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelItem14.Name = "LabelItem14"
        Me.LabelItem14.PaddingBottom = 1
        Me.LabelItem14.PaddingLeft = 3
        Me.LabelItem14.PaddingRight = 3
        Me.LabelItem14.PaddingTop = 1
        Me.LabelItem14.SingleLineColor = System.Drawing.Color.FromArgb(CType(CType(197, Byte), Integer), CType(CType(197, Byte), Integer), CType(CType(197, Byte), Integer))
        resources.ApplyResources(Me.LabelItem14, "LabelItem14")
        '
        'ItemContainerStartupAssociateFiles
        '
        '
        '
        '
        Me.ItemContainerStartupAssociateFiles.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ItemContainerStartupAssociateFiles.Name = "ItemContainerStartupAssociateFiles"
        Me.ItemContainerStartupAssociateFiles.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.LabelItem34, Me.ButtonItemAssociateFiles})
        '
        '
        '
        Me.ItemContainerStartupAssociateFiles.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'LabelItem34
        '
        Me.LabelItem34.Name = "LabelItem34"
        Me.LabelItem34.PaddingLeft = 2
        resources.ApplyResources(Me.LabelItem34, "LabelItem34")
        '
        'ButtonItemAssociateFiles
        '
        Me.ButtonItemAssociateFiles.FontBold = True
        Me.ButtonItemAssociateFiles.HotFontBold = True
        Me.ButtonItemAssociateFiles.Name = "ButtonItemAssociateFiles"
        Me.SuperTooltip1.SetSuperTooltip(Me.ButtonItemAssociateFiles, New DevComponents.DotNetBar.SuperTooltipInfo(resources.GetString("ButtonItemAssociateFiles.SuperTooltip"), My.Resources.Messages.txtTrial1, resources.GetString("ButtonItemAssociateFiles.SuperTooltip1"), My.Resources.Resources.about, CType(resources.GetObject("ButtonItemAssociateFiles.SuperTooltip2"), System.Drawing.Image), CType(resources.GetObject("ButtonItemAssociateFiles.SuperTooltip3"), DevComponents.DotNetBar.eTooltipColor), CType(resources.GetObject("ButtonItemAssociateFiles.SuperTooltip4"), Boolean), CType(resources.GetObject("ButtonItemAssociateFiles.SuperTooltip5"), Boolean), CType(resources.GetObject("ButtonItemAssociateFiles.SuperTooltip6"), System.Drawing.Size)))
        resources.ApplyResources(Me.ButtonItemAssociateFiles, "ButtonItemAssociateFiles")
        '
        'ItemContainer5
        '
        '
        '
        '
        Me.ItemContainer5.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ItemContainer5.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.ItemContainer5.MultiLine = True
        Me.ItemContainer5.Name = "ItemContainer5"
        '
        '
        '
        Me.ItemContainer5.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'ItemPanelAppearance
        '
        '
        '
        '
        Me.ItemPanelAppearance.BackgroundStyle.BackColor = System.Drawing.Color.White
        Me.ItemPanelAppearance.BackgroundStyle.BorderBottom = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ItemPanelAppearance.BackgroundStyle.BorderBottomWidth = 1
        Me.ItemPanelAppearance.BackgroundStyle.BorderColor = System.Drawing.Color.FromArgb(CType(CType(127, Byte), Integer), CType(CType(157, Byte), Integer), CType(CType(185, Byte), Integer))
        Me.ItemPanelAppearance.BackgroundStyle.BorderLeft = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ItemPanelAppearance.BackgroundStyle.BorderLeftWidth = 1
        Me.ItemPanelAppearance.BackgroundStyle.BorderRight = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ItemPanelAppearance.BackgroundStyle.BorderRightWidth = 1
        Me.ItemPanelAppearance.BackgroundStyle.BorderTop = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ItemPanelAppearance.BackgroundStyle.BorderTopWidth = 1
        Me.ItemPanelAppearance.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ItemPanelAppearance.BackgroundStyle.PaddingBottom = 1
        Me.ItemPanelAppearance.BackgroundStyle.PaddingLeft = 1
        Me.ItemPanelAppearance.BackgroundStyle.PaddingRight = 1
        Me.ItemPanelAppearance.BackgroundStyle.PaddingTop = 1
        Me.ItemPanelAppearance.ContainerControlProcessDialogKey = True
        Me.ItemPanelAppearance.Controls.Add(Me.PanelEx2)
        resources.ApplyResources(Me.ItemPanelAppearance, "ItemPanelAppearance")
        Me.ItemPanelAppearance.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ControlContainerItem2, Me.LabelItem6, Me.optAllFonts, Me.LabelItem19, Me.CheckBoxAutoSave, Me.ItemContainerEditorAutoSave, Me.LabelItem1, Me.checkAutoCorrect, Me.LabelItem28, Me.checkUseTimeStampServer, Me.ItemContainerTimestampServer, Me.LabelItem11, Me.ItemContainerStartupView, Me.ItemContainerStartView2, Me.ItemContainer3, Me.LabelItem18, Me.CheckUseTemplates, Me.ButtonItemResetTemplates})
        Me.ItemPanelAppearance.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.ItemPanelAppearance.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.ItemPanelAppearance.Name = "ItemPanelAppearance"
        '
        'PanelEx2
        '
        resources.ApplyResources(Me.PanelEx2, "PanelEx2")
        Me.PanelEx2.CanvasColor = System.Drawing.SystemColors.Control
        Me.PanelEx2.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.PanelEx2.Name = "PanelEx2"
        Me.PanelEx2.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.PanelEx2.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        Me.PanelEx2.Style.BackColor2.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground2
        Me.PanelEx2.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.PanelEx2.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.PanelEx2.Style.BorderSide = DevComponents.DotNetBar.eBorderSide.None
        Me.PanelEx2.Style.BorderWidth = 0
        Me.PanelEx2.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.PanelEx2.Style.GradientAngle = 45
        '
        'ControlContainerItem2
        '
        Me.ControlContainerItem2.AllowItemResize = False
        Me.ControlContainerItem2.Control = Me.PanelEx2
        Me.ControlContainerItem2.MenuVisibility = DevComponents.DotNetBar.eMenuVisibility.VisibleAlways
        Me.ControlContainerItem2.Name = "ControlContainerItem2"
        '
        'LabelItem6
        '
        Me.LabelItem6.BackColor = System.Drawing.Color.FromArgb(CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer))
        Me.LabelItem6.BorderSide = DevComponents.DotNetBar.eBorderSide.Bottom
        Me.LabelItem6.BorderType = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.LabelItem6.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelItem6.Name = "LabelItem6"
        Me.LabelItem6.PaddingBottom = 1
        Me.LabelItem6.PaddingLeft = 3
        Me.LabelItem6.PaddingRight = 3
        Me.LabelItem6.PaddingTop = 1
        Me.LabelItem6.SingleLineColor = System.Drawing.Color.FromArgb(CType(CType(197, Byte), Integer), CType(CType(197, Byte), Integer), CType(CType(197, Byte), Integer))
        Me.LabelItem6.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.LabelItem16})
        resources.ApplyResources(Me.LabelItem6, "LabelItem6")
        '
        'LabelItem16
        '
        Me.LabelItem16.BackColor = System.Drawing.Color.FromArgb(CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer))
        Me.LabelItem16.BorderSide = DevComponents.DotNetBar.eBorderSide.Bottom
        Me.LabelItem16.BorderType = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.LabelItem16.Name = "LabelItem16"
        Me.LabelItem16.PaddingBottom = 1
        Me.LabelItem16.PaddingLeft = 1
        Me.LabelItem16.PaddingRight = 1
        Me.LabelItem16.PaddingTop = 1
        Me.LabelItem16.SingleLineColor = System.Drawing.Color.FromArgb(CType(CType(197, Byte), Integer), CType(CType(197, Byte), Integer), CType(CType(197, Byte), Integer))
        '
        'optAllFonts
        '
        Me.optAllFonts.Name = "optAllFonts"
        Me.SuperTooltip1.SetSuperTooltip(Me.optAllFonts, New DevComponents.DotNetBar.SuperTooltipInfo(resources.GetString("optAllFonts.SuperTooltip"), My.Resources.Messages.txtTrial1, resources.GetString("optAllFonts.SuperTooltip1"), My.Resources.Resources.about, CType(resources.GetObject("optAllFonts.SuperTooltip2"), System.Drawing.Image), CType(resources.GetObject("optAllFonts.SuperTooltip3"), DevComponents.DotNetBar.eTooltipColor), CType(resources.GetObject("optAllFonts.SuperTooltip4"), Boolean), CType(resources.GetObject("optAllFonts.SuperTooltip5"), Boolean), CType(resources.GetObject("optAllFonts.SuperTooltip6"), System.Drawing.Size)))
        resources.ApplyResources(Me.optAllFonts, "optAllFonts")
        '
        'LabelItem19
        '
        Me.LabelItem19.BackColor = System.Drawing.Color.FromArgb(CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer))
        Me.LabelItem19.BorderSide = DevComponents.DotNetBar.eBorderSide.Bottom
        Me.LabelItem19.BorderType = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.LabelItem19.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelItem19.Name = "LabelItem19"
        Me.LabelItem19.PaddingBottom = 1
        Me.LabelItem19.PaddingLeft = 3
        Me.LabelItem19.PaddingRight = 3
        Me.LabelItem19.PaddingTop = 1
        Me.LabelItem19.SingleLineColor = System.Drawing.Color.FromArgb(CType(CType(197, Byte), Integer), CType(CType(197, Byte), Integer), CType(CType(197, Byte), Integer))
        Me.LabelItem19.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.LabelItem21, Me.CheckBoxItem4, Me.CheckBoxItem5})
        resources.ApplyResources(Me.LabelItem19, "LabelItem19")
        '
        'LabelItem21
        '
        Me.LabelItem21.BackColor = System.Drawing.Color.FromArgb(CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer))
        Me.LabelItem21.BorderSide = DevComponents.DotNetBar.eBorderSide.Bottom
        Me.LabelItem21.BorderType = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.LabelItem21.Name = "LabelItem21"
        Me.LabelItem21.PaddingBottom = 1
        Me.LabelItem21.PaddingLeft = 1
        Me.LabelItem21.PaddingRight = 1
        Me.LabelItem21.PaddingTop = 1
        Me.LabelItem21.SingleLineColor = System.Drawing.Color.FromArgb(CType(CType(197, Byte), Integer), CType(CType(197, Byte), Integer), CType(CType(197, Byte), Integer))
        resources.ApplyResources(Me.LabelItem21, "LabelItem21")
        '
        'CheckBoxItem4
        '
        Me.CheckBoxItem4.Name = "CheckBoxItem4"
        resources.ApplyResources(Me.CheckBoxItem4, "CheckBoxItem4")
        '
        'CheckBoxItem5
        '
        Me.CheckBoxItem5.Name = "CheckBoxItem5"
        resources.ApplyResources(Me.CheckBoxItem5, "CheckBoxItem5")
        '
        'CheckBoxAutoSave
        '
        Me.CheckBoxAutoSave.Name = "CheckBoxAutoSave"
        Me.SuperTooltip1.SetSuperTooltip(Me.CheckBoxAutoSave, New DevComponents.DotNetBar.SuperTooltipInfo(resources.GetString("CheckBoxAutoSave.SuperTooltip"), My.Resources.Messages.txtTrial1, resources.GetString("CheckBoxAutoSave.SuperTooltip1"), My.Resources.Resources.about, CType(resources.GetObject("CheckBoxAutoSave.SuperTooltip2"), System.Drawing.Image), CType(resources.GetObject("CheckBoxAutoSave.SuperTooltip3"), DevComponents.DotNetBar.eTooltipColor), CType(resources.GetObject("CheckBoxAutoSave.SuperTooltip4"), Boolean), CType(resources.GetObject("CheckBoxAutoSave.SuperTooltip5"), Boolean), CType(resources.GetObject("CheckBoxAutoSave.SuperTooltip6"), System.Drawing.Size)))
        resources.ApplyResources(Me.CheckBoxAutoSave, "CheckBoxAutoSave")
        '
        'ItemContainerEditorAutoSave
        '
        '
        '
        '
        Me.ItemContainerEditorAutoSave.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ItemContainerEditorAutoSave.Name = "ItemContainerEditorAutoSave"
        Me.ItemContainerEditorAutoSave.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.LabelItem22, Me.TextSaveInterval, Me.LabelItem32})
        '
        '
        '
        Me.ItemContainerEditorAutoSave.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'LabelItem22
        '
        Me.LabelItem22.Name = "LabelItem22"
        Me.LabelItem22.PaddingLeft = 2
        resources.ApplyResources(Me.LabelItem22, "LabelItem22")
        '
        'TextSaveInterval
        '
        Me.TextSaveInterval.MaxLength = 3
        Me.TextSaveInterval.Name = "TextSaveInterval"
        resources.ApplyResources(Me.TextSaveInterval, "TextSaveInterval")
        Me.TextSaveInterval.TextBoxWidth = 40
        Me.TextSaveInterval.WatermarkColor = System.Drawing.SystemColors.GrayText
        '
        'LabelItem32
        '
        Me.LabelItem32.Name = "LabelItem32"
        resources.ApplyResources(Me.LabelItem32, "LabelItem32")
        '
        'LabelItem1
        '
        Me.LabelItem1.BackColor = System.Drawing.Color.FromArgb(CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer))
        Me.LabelItem1.BorderSide = DevComponents.DotNetBar.eBorderSide.Bottom
        Me.LabelItem1.BorderType = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.LabelItem1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelItem1.Name = "LabelItem1"
        Me.LabelItem1.PaddingBottom = 1
        Me.LabelItem1.PaddingLeft = 3
        Me.LabelItem1.PaddingRight = 3
        Me.LabelItem1.PaddingTop = 1
        Me.LabelItem1.SingleLineColor = System.Drawing.Color.FromArgb(CType(CType(197, Byte), Integer), CType(CType(197, Byte), Integer), CType(CType(197, Byte), Integer))
        Me.LabelItem1.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.LabelItem8, Me.CheckBoxItem6, Me.CheckBoxItem7})
        resources.ApplyResources(Me.LabelItem1, "LabelItem1")
        '
        'LabelItem8
        '
        Me.LabelItem8.BackColor = System.Drawing.Color.FromArgb(CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer))
        Me.LabelItem8.BorderSide = DevComponents.DotNetBar.eBorderSide.Bottom
        Me.LabelItem8.BorderType = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.LabelItem8.Name = "LabelItem8"
        Me.LabelItem8.PaddingBottom = 1
        Me.LabelItem8.PaddingLeft = 1
        Me.LabelItem8.PaddingRight = 1
        Me.LabelItem8.PaddingTop = 1
        Me.LabelItem8.SingleLineColor = System.Drawing.Color.FromArgb(CType(CType(197, Byte), Integer), CType(CType(197, Byte), Integer), CType(CType(197, Byte), Integer))
        resources.ApplyResources(Me.LabelItem8, "LabelItem8")
        '
        'CheckBoxItem6
        '
        Me.CheckBoxItem6.Name = "CheckBoxItem6"
        resources.ApplyResources(Me.CheckBoxItem6, "CheckBoxItem6")
        '
        'CheckBoxItem7
        '
        Me.CheckBoxItem7.Name = "CheckBoxItem7"
        resources.ApplyResources(Me.CheckBoxItem7, "CheckBoxItem7")
        '
        'checkAutoCorrect
        '
        Me.checkAutoCorrect.Name = "checkAutoCorrect"
        Me.SuperTooltip1.SetSuperTooltip(Me.checkAutoCorrect, New DevComponents.DotNetBar.SuperTooltipInfo(resources.GetString("checkAutoCorrect.SuperTooltip"), My.Resources.Messages.txtTrial1, resources.GetString("checkAutoCorrect.SuperTooltip1"), My.Resources.Resources.about, CType(resources.GetObject("checkAutoCorrect.SuperTooltip2"), System.Drawing.Image), CType(resources.GetObject("checkAutoCorrect.SuperTooltip3"), DevComponents.DotNetBar.eTooltipColor), CType(resources.GetObject("checkAutoCorrect.SuperTooltip4"), Boolean), CType(resources.GetObject("checkAutoCorrect.SuperTooltip5"), Boolean), CType(resources.GetObject("checkAutoCorrect.SuperTooltip6"), System.Drawing.Size)))
        resources.ApplyResources(Me.checkAutoCorrect, "checkAutoCorrect")
        '
        'LabelItem28
        '
        Me.LabelItem28.BackColor = System.Drawing.Color.FromArgb(CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer))
        Me.LabelItem28.BorderSide = DevComponents.DotNetBar.eBorderSide.Bottom
        Me.LabelItem28.BorderType = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.LabelItem28.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelItem28.Name = "LabelItem28"
        Me.LabelItem28.PaddingBottom = 1
        Me.LabelItem28.PaddingLeft = 3
        Me.LabelItem28.PaddingRight = 3
        Me.LabelItem28.PaddingTop = 1
        Me.LabelItem28.SingleLineColor = System.Drawing.Color.FromArgb(CType(CType(197, Byte), Integer), CType(CType(197, Byte), Integer), CType(CType(197, Byte), Integer))
        Me.LabelItem28.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.LabelItem29, Me.CheckBoxItem8, Me.CheckBoxItem9})
        resources.ApplyResources(Me.LabelItem28, "LabelItem28")
        '
        'LabelItem29
        '
        Me.LabelItem29.BackColor = System.Drawing.Color.FromArgb(CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer))
        Me.LabelItem29.BorderSide = DevComponents.DotNetBar.eBorderSide.Bottom
        Me.LabelItem29.BorderType = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.LabelItem29.Name = "LabelItem29"
        Me.LabelItem29.PaddingBottom = 1
        Me.LabelItem29.PaddingLeft = 1
        Me.LabelItem29.PaddingRight = 1
        Me.LabelItem29.PaddingTop = 1
        Me.LabelItem29.SingleLineColor = System.Drawing.Color.FromArgb(CType(CType(197, Byte), Integer), CType(CType(197, Byte), Integer), CType(CType(197, Byte), Integer))
        resources.ApplyResources(Me.LabelItem29, "LabelItem29")
        '
        'CheckBoxItem8
        '
        Me.CheckBoxItem8.Name = "CheckBoxItem8"
        resources.ApplyResources(Me.CheckBoxItem8, "CheckBoxItem8")
        '
        'CheckBoxItem9
        '
        Me.CheckBoxItem9.Name = "CheckBoxItem9"
        resources.ApplyResources(Me.CheckBoxItem9, "CheckBoxItem9")
        '
        'checkUseTimeStampServer
        '
        Me.checkUseTimeStampServer.Enabled = False
        Me.checkUseTimeStampServer.Name = "checkUseTimeStampServer"
        Me.SuperTooltip1.SetSuperTooltip(Me.checkUseTimeStampServer, New DevComponents.DotNetBar.SuperTooltipInfo(resources.GetString("checkUseTimeStampServer.SuperTooltip"), My.Resources.Messages.txtTrial1, resources.GetString("checkUseTimeStampServer.SuperTooltip1"), My.Resources.Resources.about, CType(resources.GetObject("checkUseTimeStampServer.SuperTooltip2"), System.Drawing.Image), CType(resources.GetObject("checkUseTimeStampServer.SuperTooltip3"), DevComponents.DotNetBar.eTooltipColor), CType(resources.GetObject("checkUseTimeStampServer.SuperTooltip4"), Boolean), CType(resources.GetObject("checkUseTimeStampServer.SuperTooltip5"), Boolean), CType(resources.GetObject("checkUseTimeStampServer.SuperTooltip6"), System.Drawing.Size)))
        resources.ApplyResources(Me.checkUseTimeStampServer, "checkUseTimeStampServer")
        '
        'ItemContainerTimestampServer
        '
        '
        '
        '
        Me.ItemContainerTimestampServer.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ItemContainerTimestampServer.Name = "ItemContainerTimestampServer"
        Me.ItemContainerTimestampServer.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.LabelItem30, Me.TextTimestampServer, Me.ButtonValidTimeStampUrl})
        '
        '
        '
        Me.ItemContainerTimestampServer.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'LabelItem30
        '
        Me.LabelItem30.Name = "LabelItem30"
        Me.LabelItem30.PaddingLeft = 2
        resources.ApplyResources(Me.LabelItem30, "LabelItem30")
        '
        'TextTimestampServer
        '
        Me.TextTimestampServer.Name = "TextTimestampServer"
        resources.ApplyResources(Me.TextTimestampServer, "TextTimestampServer")
        Me.TextTimestampServer.TextBoxWidth = 256
        Me.TextTimestampServer.WatermarkColor = System.Drawing.SystemColors.GrayText
        '
        'ButtonValidTimeStampUrl
        '
        Me.ButtonValidTimeStampUrl.FontBold = True
        Me.ButtonValidTimeStampUrl.HotFontBold = True
        Me.ButtonValidTimeStampUrl.Name = "ButtonValidTimeStampUrl"
        Me.SuperTooltip1.SetSuperTooltip(Me.ButtonValidTimeStampUrl, New DevComponents.DotNetBar.SuperTooltipInfo(resources.GetString("ButtonValidTimeStampUrl.SuperTooltip"), My.Resources.Messages.txtTrial1, resources.GetString("ButtonValidTimeStampUrl.SuperTooltip1"), My.Resources.Resources.about, CType(resources.GetObject("ButtonValidTimeStampUrl.SuperTooltip2"), System.Drawing.Image), CType(resources.GetObject("ButtonValidTimeStampUrl.SuperTooltip3"), DevComponents.DotNetBar.eTooltipColor), CType(resources.GetObject("ButtonValidTimeStampUrl.SuperTooltip4"), Boolean), CType(resources.GetObject("ButtonValidTimeStampUrl.SuperTooltip5"), Boolean), CType(resources.GetObject("ButtonValidTimeStampUrl.SuperTooltip6"), System.Drawing.Size)))
        resources.ApplyResources(Me.ButtonValidTimeStampUrl, "ButtonValidTimeStampUrl")
        '
        'LabelItem11
        '
        Me.LabelItem11.BackColor = System.Drawing.Color.FromArgb(CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer))
        Me.LabelItem11.BorderSide = DevComponents.DotNetBar.eBorderSide.Bottom
        Me.LabelItem11.BorderType = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.LabelItem11.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelItem11.Name = "LabelItem11"
        Me.LabelItem11.PaddingBottom = 1
        Me.LabelItem11.PaddingLeft = 3
        Me.LabelItem11.PaddingRight = 3
        Me.LabelItem11.PaddingTop = 1
        Me.LabelItem11.SingleLineColor = System.Drawing.Color.FromArgb(CType(CType(197, Byte), Integer), CType(CType(197, Byte), Integer), CType(CType(197, Byte), Integer))
        Me.LabelItem11.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.LabelItem17, Me.CheckBoxItem1, Me.CheckBoxItem2})
        resources.ApplyResources(Me.LabelItem11, "LabelItem11")
        '
        'LabelItem17
        '
        Me.LabelItem17.BackColor = System.Drawing.Color.FromArgb(CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer))
        Me.LabelItem17.BorderSide = DevComponents.DotNetBar.eBorderSide.Bottom
        Me.LabelItem17.BorderType = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.LabelItem17.Name = "LabelItem17"
        Me.LabelItem17.PaddingBottom = 1
        Me.LabelItem17.PaddingLeft = 1
        Me.LabelItem17.PaddingRight = 1
        Me.LabelItem17.PaddingTop = 1
        Me.LabelItem17.SingleLineColor = System.Drawing.Color.FromArgb(CType(CType(197, Byte), Integer), CType(CType(197, Byte), Integer), CType(CType(197, Byte), Integer))
        resources.ApplyResources(Me.LabelItem17, "LabelItem17")
        '
        'CheckBoxItem1
        '
        Me.CheckBoxItem1.Name = "CheckBoxItem1"
        resources.ApplyResources(Me.CheckBoxItem1, "CheckBoxItem1")
        '
        'CheckBoxItem2
        '
        Me.CheckBoxItem2.Name = "CheckBoxItem2"
        resources.ApplyResources(Me.CheckBoxItem2, "CheckBoxItem2")
        '
        'ItemContainerStartupView
        '
        '
        '
        '
        Me.ItemContainerStartupView.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ItemContainerStartupView.Name = "ItemContainerStartupView"
        Me.ItemContainerStartupView.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.checkUseLineNumbering, Me.checkUseWordWrap, Me.checkShowWhitespace, Me.checkShowLineEnds, Me.checkAutoCaseCorrect})
        '
        '
        '
        Me.ItemContainerStartupView.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'checkUseLineNumbering
        '
        Me.checkUseLineNumbering.Name = "checkUseLineNumbering"
        resources.ApplyResources(Me.checkUseLineNumbering, "checkUseLineNumbering")
        '
        'checkUseWordWrap
        '
        Me.checkUseWordWrap.Name = "checkUseWordWrap"
        resources.ApplyResources(Me.checkUseWordWrap, "checkUseWordWrap")
        '
        'checkShowWhitespace
        '
        Me.checkShowWhitespace.Name = "checkShowWhitespace"
        resources.ApplyResources(Me.checkShowWhitespace, "checkShowWhitespace")
        '
        'checkShowLineEnds
        '
        Me.checkShowLineEnds.Name = "checkShowLineEnds"
        resources.ApplyResources(Me.checkShowLineEnds, "checkShowLineEnds")
        '
        'checkAutoCaseCorrect
        '
        Me.checkAutoCaseCorrect.Name = "checkAutoCaseCorrect"
        resources.ApplyResources(Me.checkAutoCaseCorrect, "checkAutoCaseCorrect")
        '
        'ItemContainerStartView2
        '
        '
        '
        '
        Me.ItemContainerStartView2.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ItemContainerStartView2.Name = "ItemContainerStartView2"
        Me.ItemContainerStartView2.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.checkShowWhitetabs, Me.checkConvertTabsToSpaces, Me.TextTabSize, Me.LabelEncoding, Me.ComboBoxEncoding})
        '
        '
        '
        Me.ItemContainerStartView2.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'checkShowWhitetabs
        '
        Me.checkShowWhitetabs.Name = "checkShowWhitetabs"
        resources.ApplyResources(Me.checkShowWhitetabs, "checkShowWhitetabs")
        '
        'checkConvertTabsToSpaces
        '
        Me.checkConvertTabsToSpaces.Name = "checkConvertTabsToSpaces"
        resources.ApplyResources(Me.checkConvertTabsToSpaces, "checkConvertTabsToSpaces")
        '
        'TextTabSize
        '
        Me.TextTabSize.AlwaysShowCaption = True
        resources.ApplyResources(Me.TextTabSize, "TextTabSize")
        Me.TextTabSize.MaxLength = 1
        Me.TextTabSize.Name = "TextTabSize"
        Me.TextTabSize.TextBoxWidth = 40
        Me.TextTabSize.WatermarkColor = System.Drawing.SystemColors.GrayText
        '
        'LabelEncoding
        '
        Me.LabelEncoding.Name = "LabelEncoding"
        resources.ApplyResources(Me.LabelEncoding, "LabelEncoding")
        '
        'ComboBoxEncoding
        '
        Me.ComboBoxEncoding.ComboWidth = 175
        Me.ComboBoxEncoding.DropDownHeight = 106
        Me.ComboBoxEncoding.DropDownWidth = 150
        Me.ComboBoxEncoding.Name = "ComboBoxEncoding"
        resources.ApplyResources(Me.ComboBoxEncoding, "ComboBoxEncoding")
        '
        'ItemContainer3
        '
        '
        '
        '
        Me.ItemContainer3.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ItemContainer3.Name = "ItemContainer3"
        Me.ItemContainer3.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.LabelItem33, Me.ButtonChangeFont})
        '
        '
        '
        Me.ItemContainer3.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'LabelItem33
        '
        Me.LabelItem33.Name = "LabelItem33"
        resources.ApplyResources(Me.LabelItem33, "LabelItem33")
        '
        'ButtonChangeFont
        '
        Me.ButtonChangeFont.FontBold = True
        Me.ButtonChangeFont.HotFontBold = True
        Me.ButtonChangeFont.Name = "ButtonChangeFont"
        Me.ButtonChangeFont.Shape = New DevComponents.DotNetBar.RoundRectangleShapeDescriptor(2)
        Me.SuperTooltip1.SetSuperTooltip(Me.ButtonChangeFont, New DevComponents.DotNetBar.SuperTooltipInfo(resources.GetString("ButtonChangeFont.SuperTooltip"), My.Resources.Messages.txtTrial1, resources.GetString("ButtonChangeFont.SuperTooltip1"), CType(resources.GetObject("ButtonChangeFont.SuperTooltip2"), System.Drawing.Image), CType(resources.GetObject("ButtonChangeFont.SuperTooltip3"), System.Drawing.Image), CType(resources.GetObject("ButtonChangeFont.SuperTooltip4"), DevComponents.DotNetBar.eTooltipColor), CType(resources.GetObject("ButtonChangeFont.SuperTooltip5"), Boolean), CType(resources.GetObject("ButtonChangeFont.SuperTooltip6"), Boolean), CType(resources.GetObject("ButtonChangeFont.SuperTooltip7"), System.Drawing.Size)))
        resources.ApplyResources(Me.ButtonChangeFont, "ButtonChangeFont")
        '
        'LabelItem18
        '
        Me.LabelItem18.BackColor = System.Drawing.Color.FromArgb(CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer))
        Me.LabelItem18.BorderSide = DevComponents.DotNetBar.eBorderSide.Bottom
        Me.LabelItem18.BorderType = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.LabelItem18.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelItem18.Name = "LabelItem18"
        Me.LabelItem18.PaddingBottom = 1
        Me.LabelItem18.PaddingLeft = 3
        Me.LabelItem18.PaddingRight = 3
        Me.LabelItem18.PaddingTop = 1
        Me.LabelItem18.SingleLineColor = System.Drawing.Color.FromArgb(CType(CType(197, Byte), Integer), CType(CType(197, Byte), Integer), CType(CType(197, Byte), Integer))
        Me.LabelItem18.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.LabelItem38, Me.CheckBoxItem3, Me.CheckBoxItem10})
        resources.ApplyResources(Me.LabelItem18, "LabelItem18")
        '
        'LabelItem38
        '
        Me.LabelItem38.BackColor = System.Drawing.Color.FromArgb(CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer))
        Me.LabelItem38.BorderSide = DevComponents.DotNetBar.eBorderSide.Bottom
        Me.LabelItem38.BorderType = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.LabelItem38.Name = "LabelItem38"
        Me.LabelItem38.PaddingBottom = 1
        Me.LabelItem38.PaddingLeft = 1
        Me.LabelItem38.PaddingRight = 1
        Me.LabelItem38.PaddingTop = 1
        Me.LabelItem38.SingleLineColor = System.Drawing.Color.FromArgb(CType(CType(197, Byte), Integer), CType(CType(197, Byte), Integer), CType(CType(197, Byte), Integer))
        resources.ApplyResources(Me.LabelItem38, "LabelItem38")
        '
        'CheckBoxItem3
        '
        Me.CheckBoxItem3.Name = "CheckBoxItem3"
        resources.ApplyResources(Me.CheckBoxItem3, "CheckBoxItem3")
        '
        'CheckBoxItem10
        '
        Me.CheckBoxItem10.Name = "CheckBoxItem10"
        resources.ApplyResources(Me.CheckBoxItem10, "CheckBoxItem10")
        '
        'CheckUseTemplates
        '
        Me.CheckUseTemplates.Name = "CheckUseTemplates"
        Me.SuperTooltip1.SetSuperTooltip(Me.CheckUseTemplates, New DevComponents.DotNetBar.SuperTooltipInfo(resources.GetString("CheckUseTemplates.SuperTooltip"), My.Resources.Messages.txtTrial1, resources.GetString("CheckUseTemplates.SuperTooltip1"), CType(resources.GetObject("CheckUseTemplates.SuperTooltip2"), System.Drawing.Image), CType(resources.GetObject("CheckUseTemplates.SuperTooltip3"), System.Drawing.Image), CType(resources.GetObject("CheckUseTemplates.SuperTooltip4"), DevComponents.DotNetBar.eTooltipColor)))
        resources.ApplyResources(Me.CheckUseTemplates, "CheckUseTemplates")
        '
        'ButtonItemResetTemplates
        '
        Me.ButtonItemResetTemplates.FontBold = True
        Me.ButtonItemResetTemplates.HotFontBold = True
        Me.ButtonItemResetTemplates.Name = "ButtonItemResetTemplates"
        resources.ApplyResources(Me.ButtonItemResetTemplates, "ButtonItemResetTemplates")
        '
        'ComboItem1
        '
        resources.ApplyResources(Me.ComboItem1, "ComboItem1")
        '
        'ComboItem2
        '
        resources.ApplyResources(Me.ComboItem2, "ComboItem2")
        '
        'ComboItem3
        '
        resources.ApplyResources(Me.ComboItem3, "ComboItem3")
        '
        'ComboItem4
        '
        resources.ApplyResources(Me.ComboItem4, "ComboItem4")
        '
        'ComboItem5
        '
        resources.ApplyResources(Me.ComboItem5, "ComboItem5")
        '
        'ItemPanelUserSettings
        '
        '
        '
        '
        Me.ItemPanelUserSettings.BackgroundStyle.BackColor = System.Drawing.Color.White
        Me.ItemPanelUserSettings.BackgroundStyle.BorderBottom = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ItemPanelUserSettings.BackgroundStyle.BorderBottomWidth = 1
        Me.ItemPanelUserSettings.BackgroundStyle.BorderColor = System.Drawing.Color.FromArgb(CType(CType(127, Byte), Integer), CType(CType(157, Byte), Integer), CType(CType(185, Byte), Integer))
        Me.ItemPanelUserSettings.BackgroundStyle.BorderLeft = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ItemPanelUserSettings.BackgroundStyle.BorderLeftWidth = 1
        Me.ItemPanelUserSettings.BackgroundStyle.BorderRight = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ItemPanelUserSettings.BackgroundStyle.BorderRightWidth = 1
        Me.ItemPanelUserSettings.BackgroundStyle.BorderTop = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ItemPanelUserSettings.BackgroundStyle.BorderTopWidth = 1
        Me.ItemPanelUserSettings.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ItemPanelUserSettings.BackgroundStyle.PaddingBottom = 1
        Me.ItemPanelUserSettings.BackgroundStyle.PaddingLeft = 1
        Me.ItemPanelUserSettings.BackgroundStyle.PaddingRight = 1
        Me.ItemPanelUserSettings.BackgroundStyle.PaddingTop = 1
        Me.ItemPanelUserSettings.ContainerControlProcessDialogKey = True
        Me.ItemPanelUserSettings.Controls.Add(Me.PanelEx5)
        resources.ApplyResources(Me.ItemPanelUserSettings, "ItemPanelUserSettings")
        Me.ItemPanelUserSettings.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ControlContainerItem5, Me.LabelItem10, Me.ItemContainerUserSettings, Me.LabelItem15, Me.ItemContainer1, Me.ItemContainer2})
        Me.ItemPanelUserSettings.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.ItemPanelUserSettings.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.ItemPanelUserSettings.Name = "ItemPanelUserSettings"
        '
        'PanelEx5
        '
        resources.ApplyResources(Me.PanelEx5, "PanelEx5")
        Me.PanelEx5.CanvasColor = System.Drawing.SystemColors.Control
        Me.PanelEx5.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.PanelEx5.Name = "PanelEx5"
        Me.PanelEx5.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.PanelEx5.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        Me.PanelEx5.Style.BackColor2.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground2
        Me.PanelEx5.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.PanelEx5.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.PanelEx5.Style.BorderSide = DevComponents.DotNetBar.eBorderSide.None
        Me.PanelEx5.Style.BorderWidth = 0
        Me.PanelEx5.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.PanelEx5.Style.GradientAngle = 45
        '
        'ControlContainerItem5
        '
        Me.ControlContainerItem5.AllowItemResize = False
        Me.ControlContainerItem5.Control = Me.PanelEx5
        Me.ControlContainerItem5.MenuVisibility = DevComponents.DotNetBar.eMenuVisibility.VisibleAlways
        Me.ControlContainerItem5.Name = "ControlContainerItem5"
        '
        'LabelItem10
        '
        Me.LabelItem10.BackColor = System.Drawing.Color.FromArgb(CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer))
        Me.LabelItem10.BorderSide = DevComponents.DotNetBar.eBorderSide.Bottom
        Me.LabelItem10.BorderType = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.LabelItem10.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelItem10.Name = "LabelItem10"
        Me.LabelItem10.PaddingBottom = 1
        Me.LabelItem10.PaddingLeft = 3
        Me.LabelItem10.PaddingRight = 3
        Me.LabelItem10.PaddingTop = 1
        Me.LabelItem10.SingleLineColor = System.Drawing.Color.FromArgb(CType(CType(197, Byte), Integer), CType(CType(197, Byte), Integer), CType(CType(197, Byte), Integer))
        resources.ApplyResources(Me.LabelItem10, "LabelItem10")
        '
        'ItemContainerUserSettings
        '
        '
        '
        '
        Me.ItemContainerUserSettings.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ItemContainerUserSettings.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.ItemContainerUserSettings.MultiLine = True
        Me.ItemContainerUserSettings.Name = "ItemContainerUserSettings"
        Me.ItemContainerUserSettings.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.optSaveDock, Me.optSaveWindowPosition, Me.optSaveHistory, Me.optSaveAlias})
        '
        '
        '
        Me.ItemContainerUserSettings.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'optSaveDock
        '
        Me.optSaveDock.Name = "optSaveDock"
        Me.SuperTooltip1.SetSuperTooltip(Me.optSaveDock, New DevComponents.DotNetBar.SuperTooltipInfo(resources.GetString("optSaveDock.SuperTooltip"), My.Resources.Messages.txtTrial1, resources.GetString("optSaveDock.SuperTooltip1"), My.Resources.Resources.about, CType(resources.GetObject("optSaveDock.SuperTooltip2"), System.Drawing.Image), CType(resources.GetObject("optSaveDock.SuperTooltip3"), DevComponents.DotNetBar.eTooltipColor), CType(resources.GetObject("optSaveDock.SuperTooltip4"), Boolean), CType(resources.GetObject("optSaveDock.SuperTooltip5"), Boolean), CType(resources.GetObject("optSaveDock.SuperTooltip6"), System.Drawing.Size)))
        resources.ApplyResources(Me.optSaveDock, "optSaveDock")
        '
        'optSaveWindowPosition
        '
        Me.optSaveWindowPosition.Name = "optSaveWindowPosition"
        Me.SuperTooltip1.SetSuperTooltip(Me.optSaveWindowPosition, New DevComponents.DotNetBar.SuperTooltipInfo(resources.GetString("optSaveWindowPosition.SuperTooltip"), My.Resources.Messages.txtTrial1, resources.GetString("optSaveWindowPosition.SuperTooltip1"), My.Resources.Resources.about, CType(resources.GetObject("optSaveWindowPosition.SuperTooltip2"), System.Drawing.Image), CType(resources.GetObject("optSaveWindowPosition.SuperTooltip3"), DevComponents.DotNetBar.eTooltipColor), CType(resources.GetObject("optSaveWindowPosition.SuperTooltip4"), Boolean), CType(resources.GetObject("optSaveWindowPosition.SuperTooltip5"), Boolean), CType(resources.GetObject("optSaveWindowPosition.SuperTooltip6"), System.Drawing.Size)))
        resources.ApplyResources(Me.optSaveWindowPosition, "optSaveWindowPosition")
        '
        'optSaveHistory
        '
        Me.optSaveHistory.Name = "optSaveHistory"
        Me.SuperTooltip1.SetSuperTooltip(Me.optSaveHistory, New DevComponents.DotNetBar.SuperTooltipInfo(resources.GetString("optSaveHistory.SuperTooltip"), My.Resources.Messages.txtTrial1, resources.GetString("optSaveHistory.SuperTooltip1"), My.Resources.Resources.about, CType(resources.GetObject("optSaveHistory.SuperTooltip2"), System.Drawing.Image), CType(resources.GetObject("optSaveHistory.SuperTooltip3"), DevComponents.DotNetBar.eTooltipColor), CType(resources.GetObject("optSaveHistory.SuperTooltip4"), Boolean), CType(resources.GetObject("optSaveHistory.SuperTooltip5"), Boolean), CType(resources.GetObject("optSaveHistory.SuperTooltip6"), System.Drawing.Size)))
        resources.ApplyResources(Me.optSaveHistory, "optSaveHistory")
        '
        'optSaveAlias
        '
        Me.optSaveAlias.Name = "optSaveAlias"
        Me.SuperTooltip1.SetSuperTooltip(Me.optSaveAlias, New DevComponents.DotNetBar.SuperTooltipInfo(resources.GetString("optSaveAlias.SuperTooltip"), My.Resources.Messages.txtTrial1, resources.GetString("optSaveAlias.SuperTooltip1"), My.Resources.Resources.about, CType(resources.GetObject("optSaveAlias.SuperTooltip2"), System.Drawing.Image), CType(resources.GetObject("optSaveAlias.SuperTooltip3"), DevComponents.DotNetBar.eTooltipColor), CType(resources.GetObject("optSaveAlias.SuperTooltip4"), Boolean), CType(resources.GetObject("optSaveAlias.SuperTooltip5"), Boolean), CType(resources.GetObject("optSaveAlias.SuperTooltip6"), System.Drawing.Size)))
        resources.ApplyResources(Me.optSaveAlias, "optSaveAlias")
        '
        'LabelItem15
        '
        Me.LabelItem15.BackColor = System.Drawing.Color.FromArgb(CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer))
        Me.LabelItem15.BorderSide = DevComponents.DotNetBar.eBorderSide.Bottom
        Me.LabelItem15.BorderType = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.LabelItem15.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelItem15.Name = "LabelItem15"
        Me.LabelItem15.PaddingBottom = 1
        Me.LabelItem15.PaddingLeft = 3
        Me.LabelItem15.PaddingRight = 3
        Me.LabelItem15.PaddingTop = 1
        Me.LabelItem15.SingleLineColor = System.Drawing.Color.FromArgb(CType(CType(197, Byte), Integer), CType(CType(197, Byte), Integer), CType(CType(197, Byte), Integer))
        resources.ApplyResources(Me.LabelItem15, "LabelItem15")
        '
        'ItemContainer1
        '
        '
        '
        '
        Me.ItemContainer1.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ItemContainer1.Name = "ItemContainer1"
        Me.ItemContainer1.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.CheckBoxUseProxyServer})
        '
        '
        '
        Me.ItemContainer1.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'CheckBoxUseProxyServer
        '
        Me.CheckBoxUseProxyServer.Name = "CheckBoxUseProxyServer"
        Me.SuperTooltip1.SetSuperTooltip(Me.CheckBoxUseProxyServer, New DevComponents.DotNetBar.SuperTooltipInfo(resources.GetString("CheckBoxUseProxyServer.SuperTooltip"), resources.GetString("CheckBoxUseProxyServer.SuperTooltip1"), resources.GetString("CheckBoxUseProxyServer.SuperTooltip2"), CType(resources.GetObject("CheckBoxUseProxyServer.SuperTooltip3"), System.Drawing.Image), My.Resources.Resources.lightbulb_on, CType(resources.GetObject("CheckBoxUseProxyServer.SuperTooltip4"), DevComponents.DotNetBar.eTooltipColor)))
        resources.ApplyResources(Me.CheckBoxUseProxyServer, "CheckBoxUseProxyServer")
        '
        'ItemContainer2
        '
        '
        '
        '
        Me.ItemContainer2.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ItemContainer2.MultiLine = True
        Me.ItemContainer2.Name = "ItemContainer2"
        Me.ItemContainer2.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.TextBoxProxyAddress, Me.TextBoxProxyPort, Me.TextBoxProxyUser, Me.TextBoxProxyPassword})
        '
        '
        '
        Me.ItemContainer2.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'TextBoxProxyAddress
        '
        Me.TextBoxProxyAddress.AlwaysShowCaption = True
        resources.ApplyResources(Me.TextBoxProxyAddress, "TextBoxProxyAddress")
        Me.TextBoxProxyAddress.Enabled = False
        Me.TextBoxProxyAddress.MaxLength = 256
        Me.TextBoxProxyAddress.Name = "TextBoxProxyAddress"
        Me.TextBoxProxyAddress.TextBoxWidth = 300
        Me.TextBoxProxyAddress.WatermarkColor = System.Drawing.SystemColors.GrayText
        '
        'TextBoxProxyPort
        '
        Me.TextBoxProxyPort.AlwaysShowCaption = True
        resources.ApplyResources(Me.TextBoxProxyPort, "TextBoxProxyPort")
        Me.TextBoxProxyPort.Enabled = False
        Me.TextBoxProxyPort.MaxLength = 5
        Me.TextBoxProxyPort.Name = "TextBoxProxyPort"
        Me.TextBoxProxyPort.WatermarkColor = System.Drawing.SystemColors.GrayText
        '
        'TextBoxProxyUser
        '
        Me.TextBoxProxyUser.AlwaysShowCaption = True
        resources.ApplyResources(Me.TextBoxProxyUser, "TextBoxProxyUser")
        Me.TextBoxProxyUser.Enabled = False
        Me.TextBoxProxyUser.MaxLength = 256
        Me.TextBoxProxyUser.Name = "TextBoxProxyUser"
        Me.TextBoxProxyUser.TextBoxWidth = 220
        Me.TextBoxProxyUser.WatermarkColor = System.Drawing.SystemColors.GrayText
        '
        'TextBoxProxyPassword
        '
        Me.TextBoxProxyPassword.AlwaysShowCaption = True
        resources.ApplyResources(Me.TextBoxProxyPassword, "TextBoxProxyPassword")
        Me.TextBoxProxyPassword.Enabled = False
        Me.TextBoxProxyPassword.MaxLength = 256
        Me.TextBoxProxyPassword.Name = "TextBoxProxyPassword"
        Me.TextBoxProxyPassword.TextBoxWidth = 100
        Me.TextBoxProxyPassword.UseSystemPasswordChar = True
        Me.TextBoxProxyPassword.WatermarkColor = System.Drawing.SystemColors.GrayText
        '
        'ItemPanelConsole
        '
        '
        '
        '
        Me.ItemPanelConsole.BackgroundStyle.BackColor = System.Drawing.Color.White
        Me.ItemPanelConsole.BackgroundStyle.BorderBottom = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ItemPanelConsole.BackgroundStyle.BorderBottomWidth = 1
        Me.ItemPanelConsole.BackgroundStyle.BorderColor = System.Drawing.Color.FromArgb(CType(CType(127, Byte), Integer), CType(CType(157, Byte), Integer), CType(CType(185, Byte), Integer))
        Me.ItemPanelConsole.BackgroundStyle.BorderLeft = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ItemPanelConsole.BackgroundStyle.BorderLeftWidth = 1
        Me.ItemPanelConsole.BackgroundStyle.BorderRight = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ItemPanelConsole.BackgroundStyle.BorderRightWidth = 1
        Me.ItemPanelConsole.BackgroundStyle.BorderTop = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ItemPanelConsole.BackgroundStyle.BorderTopWidth = 1
        Me.ItemPanelConsole.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ItemPanelConsole.BackgroundStyle.PaddingBottom = 1
        Me.ItemPanelConsole.BackgroundStyle.PaddingLeft = 1
        Me.ItemPanelConsole.BackgroundStyle.PaddingRight = 1
        Me.ItemPanelConsole.BackgroundStyle.PaddingTop = 1
        Me.ItemPanelConsole.ContainerControlProcessDialogKey = True
        Me.ItemPanelConsole.Controls.Add(Me.PanelEx6)
        resources.ApplyResources(Me.ItemPanelConsole, "ItemPanelConsole")
        Me.ItemPanelConsole.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ControlContainerItem6, Me.LabelItem12, Me.ItemContainerConsoleFunctionality, Me.LabelItem20, Me.ItemContainerConsoleFont})
        Me.ItemPanelConsole.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.ItemPanelConsole.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.ItemPanelConsole.Name = "ItemPanelConsole"
        '
        'PanelEx6
        '
        resources.ApplyResources(Me.PanelEx6, "PanelEx6")
        Me.PanelEx6.CanvasColor = System.Drawing.SystemColors.Control
        Me.PanelEx6.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.PanelEx6.Name = "PanelEx6"
        Me.PanelEx6.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.PanelEx6.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        Me.PanelEx6.Style.BackColor2.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground2
        Me.PanelEx6.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.PanelEx6.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.PanelEx6.Style.BorderSide = DevComponents.DotNetBar.eBorderSide.None
        Me.PanelEx6.Style.BorderWidth = 0
        Me.PanelEx6.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.PanelEx6.Style.GradientAngle = 45
        '
        'ControlContainerItem6
        '
        Me.ControlContainerItem6.AllowItemResize = False
        Me.ControlContainerItem6.Control = Me.PanelEx6
        Me.ControlContainerItem6.MenuVisibility = DevComponents.DotNetBar.eMenuVisibility.VisibleAlways
        Me.ControlContainerItem6.Name = "ControlContainerItem6"
        '
        'LabelItem12
        '
        Me.LabelItem12.BackColor = System.Drawing.Color.FromArgb(CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer))
        Me.LabelItem12.BorderSide = DevComponents.DotNetBar.eBorderSide.Bottom
        Me.LabelItem12.BorderType = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.LabelItem12.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelItem12.Name = "LabelItem12"
        Me.LabelItem12.PaddingBottom = 1
        Me.LabelItem12.PaddingLeft = 3
        Me.LabelItem12.PaddingRight = 3
        Me.LabelItem12.PaddingTop = 1
        Me.LabelItem12.SingleLineColor = System.Drawing.Color.FromArgb(CType(CType(197, Byte), Integer), CType(CType(197, Byte), Integer), CType(CType(197, Byte), Integer))
        resources.ApplyResources(Me.LabelItem12, "LabelItem12")
        '
        'ItemContainerConsoleFunctionality
        '
        '
        '
        '
        Me.ItemContainerConsoleFunctionality.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ItemContainerConsoleFunctionality.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.ItemContainerConsoleFunctionality.MultiLine = True
        Me.ItemContainerConsoleFunctionality.Name = "ItemContainerConsoleFunctionality"
        Me.ItemContainerConsoleFunctionality.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.optQuickEditEnabled, Me.optAllowCtrlCForClip, Me.optEnableFormMove})
        '
        '
        '
        Me.ItemContainerConsoleFunctionality.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'optQuickEditEnabled
        '
        Me.optQuickEditEnabled.Name = "optQuickEditEnabled"
        Me.SuperTooltip1.SetSuperTooltip(Me.optQuickEditEnabled, New DevComponents.DotNetBar.SuperTooltipInfo(resources.GetString("optQuickEditEnabled.SuperTooltip"), My.Resources.Messages.txtTrial1, resources.GetString("optQuickEditEnabled.SuperTooltip1"), My.Resources.Resources.about, CType(resources.GetObject("optQuickEditEnabled.SuperTooltip2"), System.Drawing.Image), CType(resources.GetObject("optQuickEditEnabled.SuperTooltip3"), DevComponents.DotNetBar.eTooltipColor), CType(resources.GetObject("optQuickEditEnabled.SuperTooltip4"), Boolean), CType(resources.GetObject("optQuickEditEnabled.SuperTooltip5"), Boolean), CType(resources.GetObject("optQuickEditEnabled.SuperTooltip6"), System.Drawing.Size)))
        resources.ApplyResources(Me.optQuickEditEnabled, "optQuickEditEnabled")
        '
        'optAllowCtrlCForClip
        '
        Me.optAllowCtrlCForClip.Name = "optAllowCtrlCForClip"
        Me.SuperTooltip1.SetSuperTooltip(Me.optAllowCtrlCForClip, New DevComponents.DotNetBar.SuperTooltipInfo(resources.GetString("optAllowCtrlCForClip.SuperTooltip"), My.Resources.Messages.txtTrial1, resources.GetString("optAllowCtrlCForClip.SuperTooltip1"), My.Resources.Resources.about, CType(resources.GetObject("optAllowCtrlCForClip.SuperTooltip2"), System.Drawing.Image), CType(resources.GetObject("optAllowCtrlCForClip.SuperTooltip3"), DevComponents.DotNetBar.eTooltipColor), CType(resources.GetObject("optAllowCtrlCForClip.SuperTooltip4"), Boolean), CType(resources.GetObject("optAllowCtrlCForClip.SuperTooltip5"), Boolean), CType(resources.GetObject("optAllowCtrlCForClip.SuperTooltip6"), System.Drawing.Size)))
        resources.ApplyResources(Me.optAllowCtrlCForClip, "optAllowCtrlCForClip")
        Me.optAllowCtrlCForClip.Visible = False
        '
        'optEnableFormMove
        '
        Me.optEnableFormMove.Name = "optEnableFormMove"
        Me.SuperTooltip1.SetSuperTooltip(Me.optEnableFormMove, New DevComponents.DotNetBar.SuperTooltipInfo(resources.GetString("optEnableFormMove.SuperTooltip"), My.Resources.Messages.txtTrial1, resources.GetString("optEnableFormMove.SuperTooltip1"), My.Resources.Resources.about, CType(resources.GetObject("optEnableFormMove.SuperTooltip2"), System.Drawing.Image), CType(resources.GetObject("optEnableFormMove.SuperTooltip3"), DevComponents.DotNetBar.eTooltipColor), CType(resources.GetObject("optEnableFormMove.SuperTooltip4"), Boolean), CType(resources.GetObject("optEnableFormMove.SuperTooltip5"), Boolean), CType(resources.GetObject("optEnableFormMove.SuperTooltip6"), System.Drawing.Size)))
        resources.ApplyResources(Me.optEnableFormMove, "optEnableFormMove")
        '
        'LabelItem20
        '
        Me.LabelItem20.BackColor = System.Drawing.Color.FromArgb(CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer))
        Me.LabelItem20.BorderSide = DevComponents.DotNetBar.eBorderSide.Bottom
        Me.LabelItem20.BorderType = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.LabelItem20.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelItem20.Name = "LabelItem20"
        Me.LabelItem20.PaddingBottom = 1
        Me.LabelItem20.PaddingLeft = 3
        Me.LabelItem20.PaddingRight = 3
        Me.LabelItem20.PaddingTop = 1
        Me.LabelItem20.SingleLineColor = System.Drawing.Color.FromArgb(CType(CType(197, Byte), Integer), CType(CType(197, Byte), Integer), CType(CType(197, Byte), Integer))
        resources.ApplyResources(Me.LabelItem20, "LabelItem20")
        '
        'ItemContainerConsoleFont
        '
        '
        '
        '
        Me.ItemContainerConsoleFont.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ItemContainerConsoleFont.Name = "ItemContainerConsoleFont"
        Me.ItemContainerConsoleFont.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.LabelItem36, Me.ButtonItemUpdateConsoleProperties})
        '
        '
        '
        Me.ItemContainerConsoleFont.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'LabelItem36
        '
        Me.LabelItem36.Name = "LabelItem36"
        Me.LabelItem36.PaddingLeft = 2
        resources.ApplyResources(Me.LabelItem36, "LabelItem36")
        '
        'ButtonItemUpdateConsoleProperties
        '
        Me.ButtonItemUpdateConsoleProperties.FontBold = True
        Me.ButtonItemUpdateConsoleProperties.HotFontBold = True
        Me.ButtonItemUpdateConsoleProperties.Name = "ButtonItemUpdateConsoleProperties"
        Me.SuperTooltip1.SetSuperTooltip(Me.ButtonItemUpdateConsoleProperties, New DevComponents.DotNetBar.SuperTooltipInfo(resources.GetString("ButtonItemUpdateConsoleProperties.SuperTooltip"), My.Resources.Messages.txtTrial1, resources.GetString("ButtonItemUpdateConsoleProperties.SuperTooltip1"), My.Resources.Resources.about, CType(resources.GetObject("ButtonItemUpdateConsoleProperties.SuperTooltip2"), System.Drawing.Image), CType(resources.GetObject("ButtonItemUpdateConsoleProperties.SuperTooltip3"), DevComponents.DotNetBar.eTooltipColor), CType(resources.GetObject("ButtonItemUpdateConsoleProperties.SuperTooltip4"), Boolean), CType(resources.GetObject("ButtonItemUpdateConsoleProperties.SuperTooltip5"), Boolean), CType(resources.GetObject("ButtonItemUpdateConsoleProperties.SuperTooltip6"), System.Drawing.Size)))
        resources.ApplyResources(Me.ButtonItemUpdateConsoleProperties, "ButtonItemUpdateConsoleProperties")
        '
        'SuperTooltip1
        '
        Me.SuperTooltip1.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        '
        'CheckBoxExecuteOnEnter
        '
        Me.CheckBoxExecuteOnEnter.Name = "CheckBoxExecuteOnEnter"
        Me.SuperTooltip1.SetSuperTooltip(Me.CheckBoxExecuteOnEnter, New DevComponents.DotNetBar.SuperTooltipInfo(resources.GetString("CheckBoxExecuteOnEnter.SuperTooltip"), My.Resources.Messages.txtTrial1, resources.GetString("CheckBoxExecuteOnEnter.SuperTooltip1"), My.Resources.Resources.about, CType(resources.GetObject("CheckBoxExecuteOnEnter.SuperTooltip2"), System.Drawing.Image), CType(resources.GetObject("CheckBoxExecuteOnEnter.SuperTooltip3"), DevComponents.DotNetBar.eTooltipColor), CType(resources.GetObject("CheckBoxExecuteOnEnter.SuperTooltip4"), Boolean), CType(resources.GetObject("CheckBoxExecuteOnEnter.SuperTooltip5"), Boolean), CType(resources.GetObject("CheckBoxExecuteOnEnter.SuperTooltip6"), System.Drawing.Size)))
        resources.ApplyResources(Me.CheckBoxExecuteOnEnter, "CheckBoxExecuteOnEnter")
        '
        'CheckBoxExecuteOnDC
        '
        Me.CheckBoxExecuteOnDC.Name = "CheckBoxExecuteOnDC"
        Me.SuperTooltip1.SetSuperTooltip(Me.CheckBoxExecuteOnDC, New DevComponents.DotNetBar.SuperTooltipInfo(resources.GetString("CheckBoxExecuteOnDC.SuperTooltip"), My.Resources.Messages.txtTrial1, resources.GetString("CheckBoxExecuteOnDC.SuperTooltip1"), My.Resources.Resources.about, CType(resources.GetObject("CheckBoxExecuteOnDC.SuperTooltip2"), System.Drawing.Image), CType(resources.GetObject("CheckBoxExecuteOnDC.SuperTooltip3"), DevComponents.DotNetBar.eTooltipColor), CType(resources.GetObject("CheckBoxExecuteOnDC.SuperTooltip4"), Boolean), CType(resources.GetObject("CheckBoxExecuteOnDC.SuperTooltip5"), Boolean), CType(resources.GetObject("CheckBoxExecuteOnDC.SuperTooltip6"), System.Drawing.Size)))
        resources.ApplyResources(Me.CheckBoxExecuteOnDC, "CheckBoxExecuteOnDC")
        '
        'CheckBoxShowExecuteWarning
        '
        Me.CheckBoxShowExecuteWarning.Name = "CheckBoxShowExecuteWarning"
        Me.SuperTooltip1.SetSuperTooltip(Me.CheckBoxShowExecuteWarning, New DevComponents.DotNetBar.SuperTooltipInfo(resources.GetString("CheckBoxShowExecuteWarning.SuperTooltip"), My.Resources.Messages.txtTrial1, resources.GetString("CheckBoxShowExecuteWarning.SuperTooltip1"), My.Resources.Resources.about, CType(resources.GetObject("CheckBoxShowExecuteWarning.SuperTooltip2"), System.Drawing.Image), CType(resources.GetObject("CheckBoxShowExecuteWarning.SuperTooltip3"), DevComponents.DotNetBar.eTooltipColor), CType(resources.GetObject("CheckBoxShowExecuteWarning.SuperTooltip4"), Boolean), CType(resources.GetObject("CheckBoxShowExecuteWarning.SuperTooltip5"), Boolean), CType(resources.GetObject("CheckBoxShowExecuteWarning.SuperTooltip6"), System.Drawing.Size)))
        resources.ApplyResources(Me.CheckBoxShowExecuteWarning, "CheckBoxShowExecuteWarning")
        '
        'CheckBoxDownloadNoInfo
        '
        Me.CheckBoxDownloadNoInfo.Name = "CheckBoxDownloadNoInfo"
        Me.SuperTooltip1.SetSuperTooltip(Me.CheckBoxDownloadNoInfo, New DevComponents.DotNetBar.SuperTooltipInfo(resources.GetString("CheckBoxDownloadNoInfo.SuperTooltip"), My.Resources.Messages.txtTrial1, resources.GetString("CheckBoxDownloadNoInfo.SuperTooltip1"), My.Resources.Resources.about, CType(resources.GetObject("CheckBoxDownloadNoInfo.SuperTooltip2"), System.Drawing.Image), CType(resources.GetObject("CheckBoxDownloadNoInfo.SuperTooltip3"), DevComponents.DotNetBar.eTooltipColor), CType(resources.GetObject("CheckBoxDownloadNoInfo.SuperTooltip4"), Boolean), CType(resources.GetObject("CheckBoxDownloadNoInfo.SuperTooltip5"), Boolean), CType(resources.GetObject("CheckBoxDownloadNoInfo.SuperTooltip6"), System.Drawing.Size)))
        resources.ApplyResources(Me.CheckBoxDownloadNoInfo, "CheckBoxDownloadNoInfo")
        '
        'optPersistedSnapins
        '
        Me.optPersistedSnapins.Name = "optPersistedSnapins"
        Me.SuperTooltip1.SetSuperTooltip(Me.optPersistedSnapins, New DevComponents.DotNetBar.SuperTooltipInfo(resources.GetString("optPersistedSnapins.SuperTooltip"), My.Resources.Messages.txtTrial1, resources.GetString("optPersistedSnapins.SuperTooltip1"), My.Resources.Resources.about, CType(resources.GetObject("optPersistedSnapins.SuperTooltip2"), System.Drawing.Image), CType(resources.GetObject("optPersistedSnapins.SuperTooltip3"), DevComponents.DotNetBar.eTooltipColor), CType(resources.GetObject("optPersistedSnapins.SuperTooltip4"), Boolean), CType(resources.GetObject("optPersistedSnapins.SuperTooltip5"), Boolean), CType(resources.GetObject("optPersistedSnapins.SuperTooltip6"), System.Drawing.Size)))
        resources.ApplyResources(Me.optPersistedSnapins, "optPersistedSnapins")
        '
        'optPersistedModules
        '
        Me.optPersistedModules.Name = "optPersistedModules"
        Me.SuperTooltip1.SetSuperTooltip(Me.optPersistedModules, New DevComponents.DotNetBar.SuperTooltipInfo(resources.GetString("optPersistedModules.SuperTooltip"), My.Resources.Messages.txtTrial1, resources.GetString("optPersistedModules.SuperTooltip1"), My.Resources.Resources.about, CType(resources.GetObject("optPersistedModules.SuperTooltip2"), System.Drawing.Image), CType(resources.GetObject("optPersistedModules.SuperTooltip3"), DevComponents.DotNetBar.eTooltipColor), CType(resources.GetObject("optPersistedModules.SuperTooltip4"), Boolean), CType(resources.GetObject("optPersistedModules.SuperTooltip5"), Boolean), CType(resources.GetObject("optPersistedModules.SuperTooltip6"), System.Drawing.Size)))
        resources.ApplyResources(Me.optPersistedModules, "optPersistedModules")
        '
        'CheckBoxUseOutGridView
        '
        Me.CheckBoxUseOutGridView.Name = "CheckBoxUseOutGridView"
        Me.SuperTooltip1.SetSuperTooltip(Me.CheckBoxUseOutGridView, New DevComponents.DotNetBar.SuperTooltipInfo(resources.GetString("CheckBoxUseOutGridView.SuperTooltip"), My.Resources.Messages.txtTrial1, resources.GetString("CheckBoxUseOutGridView.SuperTooltip1"), My.Resources.Resources.about, CType(resources.GetObject("CheckBoxUseOutGridView.SuperTooltip2"), System.Drawing.Image), CType(resources.GetObject("CheckBoxUseOutGridView.SuperTooltip3"), DevComponents.DotNetBar.eTooltipColor), CType(resources.GetObject("CheckBoxUseOutGridView.SuperTooltip4"), Boolean), CType(resources.GetObject("CheckBoxUseOutGridView.SuperTooltip5"), Boolean), CType(resources.GetObject("CheckBoxUseOutGridView.SuperTooltip6"), System.Drawing.Size)))
        resources.ApplyResources(Me.CheckBoxUseOutGridView, "CheckBoxUseOutGridView")
        '
        'ItemPanelQuickClick
        '
        '
        '
        '
        Me.ItemPanelQuickClick.BackgroundStyle.BackColor = System.Drawing.Color.White
        Me.ItemPanelQuickClick.BackgroundStyle.BorderBottom = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ItemPanelQuickClick.BackgroundStyle.BorderBottomWidth = 1
        Me.ItemPanelQuickClick.BackgroundStyle.BorderColor = System.Drawing.Color.FromArgb(CType(CType(127, Byte), Integer), CType(CType(157, Byte), Integer), CType(CType(185, Byte), Integer))
        Me.ItemPanelQuickClick.BackgroundStyle.BorderLeft = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ItemPanelQuickClick.BackgroundStyle.BorderLeftWidth = 1
        Me.ItemPanelQuickClick.BackgroundStyle.BorderRight = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ItemPanelQuickClick.BackgroundStyle.BorderRightWidth = 1
        Me.ItemPanelQuickClick.BackgroundStyle.BorderTop = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ItemPanelQuickClick.BackgroundStyle.BorderTopWidth = 1
        Me.ItemPanelQuickClick.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ItemPanelQuickClick.BackgroundStyle.PaddingBottom = 1
        Me.ItemPanelQuickClick.BackgroundStyle.PaddingLeft = 1
        Me.ItemPanelQuickClick.BackgroundStyle.PaddingRight = 1
        Me.ItemPanelQuickClick.BackgroundStyle.PaddingTop = 1
        Me.ItemPanelQuickClick.ContainerControlProcessDialogKey = True
        Me.ItemPanelQuickClick.Controls.Add(Me.PanelEx3)
        resources.ApplyResources(Me.ItemPanelQuickClick, "ItemPanelQuickClick")
        Me.ItemPanelQuickClick.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ControlContainerItem3, Me.LabelItem24, Me.ItemContainerQCSecurity, Me.LabelItem26, Me.ItemContainerQCDownload, Me.LabelItem25, Me.ItemContainerQCMaintenance, Me.LabelItem31, Me.CheckBoxUseOutGridView})
        Me.ItemPanelQuickClick.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.ItemPanelQuickClick.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.ItemPanelQuickClick.Name = "ItemPanelQuickClick"
        '
        'PanelEx3
        '
        resources.ApplyResources(Me.PanelEx3, "PanelEx3")
        Me.PanelEx3.CanvasColor = System.Drawing.SystemColors.Control
        Me.PanelEx3.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.PanelEx3.Name = "PanelEx3"
        Me.PanelEx3.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.PanelEx3.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        Me.PanelEx3.Style.BackColor2.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground2
        Me.PanelEx3.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.PanelEx3.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.PanelEx3.Style.BorderSide = DevComponents.DotNetBar.eBorderSide.None
        Me.PanelEx3.Style.BorderWidth = 0
        Me.PanelEx3.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.PanelEx3.Style.GradientAngle = 45
        '
        'ControlContainerItem3
        '
        Me.ControlContainerItem3.AllowItemResize = False
        Me.ControlContainerItem3.Control = Me.PanelEx3
        Me.ControlContainerItem3.MenuVisibility = DevComponents.DotNetBar.eMenuVisibility.VisibleAlways
        Me.ControlContainerItem3.Name = "ControlContainerItem3"
        '
        'LabelItem24
        '
        Me.LabelItem24.BackColor = System.Drawing.Color.FromArgb(CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer))
        Me.LabelItem24.BorderSide = DevComponents.DotNetBar.eBorderSide.Bottom
        Me.LabelItem24.BorderType = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.LabelItem24.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelItem24.Name = "LabelItem24"
        Me.LabelItem24.PaddingBottom = 1
        Me.LabelItem24.PaddingLeft = 3
        Me.LabelItem24.PaddingRight = 3
        Me.LabelItem24.PaddingTop = 1
        Me.LabelItem24.SingleLineColor = System.Drawing.Color.FromArgb(CType(CType(197, Byte), Integer), CType(CType(197, Byte), Integer), CType(CType(197, Byte), Integer))
        resources.ApplyResources(Me.LabelItem24, "LabelItem24")
        '
        'ItemContainerQCSecurity
        '
        '
        '
        '
        Me.ItemContainerQCSecurity.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ItemContainerQCSecurity.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.ItemContainerQCSecurity.MultiLine = True
        Me.ItemContainerQCSecurity.Name = "ItemContainerQCSecurity"
        Me.ItemContainerQCSecurity.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.CheckBoxExecuteOnEnter, Me.CheckBoxExecuteOnDC, Me.CheckBoxShowExecuteWarning})
        '
        '
        '
        Me.ItemContainerQCSecurity.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'LabelItem26
        '
        Me.LabelItem26.BackColor = System.Drawing.Color.FromArgb(CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer))
        Me.LabelItem26.BorderSide = DevComponents.DotNetBar.eBorderSide.Bottom
        Me.LabelItem26.BorderType = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.LabelItem26.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelItem26.Name = "LabelItem26"
        Me.LabelItem26.PaddingBottom = 1
        Me.LabelItem26.PaddingLeft = 3
        Me.LabelItem26.PaddingRight = 3
        Me.LabelItem26.PaddingTop = 1
        Me.LabelItem26.SingleLineColor = System.Drawing.Color.FromArgb(CType(CType(197, Byte), Integer), CType(CType(197, Byte), Integer), CType(CType(197, Byte), Integer))
        resources.ApplyResources(Me.LabelItem26, "LabelItem26")
        '
        'ItemContainerQCDownload
        '
        '
        '
        '
        Me.ItemContainerQCDownload.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ItemContainerQCDownload.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.ItemContainerQCDownload.MultiLine = True
        Me.ItemContainerQCDownload.Name = "ItemContainerQCDownload"
        Me.ItemContainerQCDownload.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.CheckBoxDownloadNoInfo})
        '
        '
        '
        Me.ItemContainerQCDownload.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'LabelItem25
        '
        Me.LabelItem25.BackColor = System.Drawing.Color.FromArgb(CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer))
        Me.LabelItem25.BorderSide = DevComponents.DotNetBar.eBorderSide.Bottom
        Me.LabelItem25.BorderType = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.LabelItem25.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelItem25.Name = "LabelItem25"
        Me.LabelItem25.PaddingBottom = 1
        Me.LabelItem25.PaddingLeft = 3
        Me.LabelItem25.PaddingRight = 3
        Me.LabelItem25.PaddingTop = 1
        Me.LabelItem25.SingleLineColor = System.Drawing.Color.FromArgb(CType(CType(197, Byte), Integer), CType(CType(197, Byte), Integer), CType(CType(197, Byte), Integer))
        resources.ApplyResources(Me.LabelItem25, "LabelItem25")
        '
        'ItemContainerQCMaintenance
        '
        '
        '
        '
        Me.ItemContainerQCMaintenance.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ItemContainerQCMaintenance.Name = "ItemContainerQCMaintenance"
        Me.ItemContainerQCMaintenance.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.LabelItem37, Me.ButtonItemResetQCDefault})
        '
        '
        '
        Me.ItemContainerQCMaintenance.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'LabelItem37
        '
        Me.LabelItem37.Name = "LabelItem37"
        resources.ApplyResources(Me.LabelItem37, "LabelItem37")
        '
        'ButtonItemResetQCDefault
        '
        Me.ButtonItemResetQCDefault.FontBold = True
        Me.ButtonItemResetQCDefault.HotFontBold = True
        Me.ButtonItemResetQCDefault.Name = "ButtonItemResetQCDefault"
        resources.ApplyResources(Me.ButtonItemResetQCDefault, "ButtonItemResetQCDefault")
        '
        'LabelItem31
        '
        Me.LabelItem31.BackColor = System.Drawing.Color.FromArgb(CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer))
        Me.LabelItem31.BorderSide = DevComponents.DotNetBar.eBorderSide.Bottom
        Me.LabelItem31.BorderType = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.LabelItem31.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelItem31.Name = "LabelItem31"
        Me.LabelItem31.PaddingBottom = 1
        Me.LabelItem31.PaddingLeft = 3
        Me.LabelItem31.PaddingRight = 3
        Me.LabelItem31.PaddingTop = 1
        Me.LabelItem31.SingleLineColor = System.Drawing.Color.FromArgb(CType(CType(197, Byte), Integer), CType(CType(197, Byte), Integer), CType(CType(197, Byte), Integer))
        resources.ApplyResources(Me.LabelItem31, "LabelItem31")
        '
        'TabControl1
        '
        Me.TabControl1.CanReorderTabs = True
        Me.TabControl1.Controls.Add(Me.TabControlPanelStartup)
        Me.TabControl1.Controls.Add(Me.TabControlPanelCodeComplete)
        Me.TabControl1.Controls.Add(Me.TabControlPanelEditor)
        Me.TabControl1.Controls.Add(Me.TabControlPanelResources)
        Me.TabControl1.Controls.Add(Me.TabControlPanelConsole)
        Me.TabControl1.Controls.Add(Me.TabControlPanelQuickClick)
        Me.TabControl1.Controls.Add(Me.TabControlPanelUserSettings)
        Me.TabControl1.Controls.Add(Me.TabControlPanelEmail)
        Me.TabControl1.Controls.Add(Me.TabControlPanel1)
        Me.TabControl1.Controls.Add(Me.TabControlPanel2)
        resources.ApplyResources(Me.TabControl1, "TabControl1")
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedTabFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.TabControl1.SelectedTabIndex = 0
        Me.TabControl1.ShowFocusRectangle = False
        Me.TabControl1.Style = DevComponents.DotNetBar.eTabStripStyle.Flat
        Me.TabControl1.TabLayoutType = DevComponents.DotNetBar.eTabLayoutType.FixedWithNavigationBox
        Me.TabControl1.Tabs.Add(Me.TabItemStartup)
        Me.TabControl1.Tabs.Add(Me.TabItemCodeComplete)
        Me.TabControl1.Tabs.Add(Me.TabItemConsole)
        Me.TabControl1.Tabs.Add(Me.TabItemEditor)
        Me.TabControl1.Tabs.Add(Me.TabItemUserSettings)
        Me.TabControl1.Tabs.Add(Me.TabItemQuickClick)
        Me.TabControl1.Tabs.Add(Me.TabItemEmail)
        Me.TabControl1.Tabs.Add(Me.TabItemSharing)
        Me.TabControl1.Tabs.Add(Me.TabItemSCC)
        Me.TabControl1.Tabs.Add(Me.TabItemResources)
        Me.TabControl1.TabsVisible = False
        '
        'TabControlPanelCodeComplete
        '
        Me.TabControlPanelCodeComplete.Controls.Add(Me.ItemPanelIntellisense)
        resources.ApplyResources(Me.TabControlPanelCodeComplete, "TabControlPanelCodeComplete")
        Me.TabControlPanelCodeComplete.Name = "TabControlPanelCodeComplete"
        Me.TabControlPanelCodeComplete.Style.BackColor1.Color = System.Drawing.SystemColors.Control
        Me.TabControlPanelCodeComplete.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.TabControlPanelCodeComplete.Style.BorderColor.Color = System.Drawing.SystemColors.ControlDark
        Me.TabControlPanelCodeComplete.Style.BorderSide = DevComponents.DotNetBar.eBorderSide.Left Or DevComponents.DotNetBar.eBorderSide.Right Or DevComponents.DotNetBar.eBorderSide.Bottom
        Me.TabControlPanelCodeComplete.Style.GradientAngle = 90
        Me.TabControlPanelCodeComplete.TabItem = Me.TabItemCodeComplete
        '
        'TabItemCodeComplete
        '
        Me.TabItemCodeComplete.AttachedControl = Me.TabControlPanelCodeComplete
        Me.TabItemCodeComplete.Name = "TabItemCodeComplete"
        resources.ApplyResources(Me.TabItemCodeComplete, "TabItemCodeComplete")
        '
        'TabControlPanelStartup
        '
        Me.TabControlPanelStartup.Controls.Add(Me.ItemPanelStartup)
        resources.ApplyResources(Me.TabControlPanelStartup, "TabControlPanelStartup")
        Me.TabControlPanelStartup.Name = "TabControlPanelStartup"
        Me.TabControlPanelStartup.Style.BackColor1.Color = System.Drawing.SystemColors.Control
        Me.TabControlPanelStartup.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.TabControlPanelStartup.Style.BorderColor.Color = System.Drawing.SystemColors.ControlDark
        Me.TabControlPanelStartup.Style.BorderSide = DevComponents.DotNetBar.eBorderSide.Left Or DevComponents.DotNetBar.eBorderSide.Right Or DevComponents.DotNetBar.eBorderSide.Bottom
        Me.TabControlPanelStartup.Style.GradientAngle = 90
        Me.TabControlPanelStartup.TabItem = Me.TabItemStartup
        '
        'TabItemStartup
        '
        Me.TabItemStartup.AttachedControl = Me.TabControlPanelStartup
        Me.TabItemStartup.Name = "TabItemStartup"
        resources.ApplyResources(Me.TabItemStartup, "TabItemStartup")
        '
        'TabControlPanelEditor
        '
        Me.TabControlPanelEditor.Controls.Add(Me.ItemPanelAppearance)
        resources.ApplyResources(Me.TabControlPanelEditor, "TabControlPanelEditor")
        Me.TabControlPanelEditor.Name = "TabControlPanelEditor"
        Me.TabControlPanelEditor.Style.BackColor1.Color = System.Drawing.SystemColors.Control
        Me.TabControlPanelEditor.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.TabControlPanelEditor.Style.BorderColor.Color = System.Drawing.SystemColors.ControlDark
        Me.TabControlPanelEditor.Style.BorderSide = DevComponents.DotNetBar.eBorderSide.Left Or DevComponents.DotNetBar.eBorderSide.Right Or DevComponents.DotNetBar.eBorderSide.Bottom
        Me.TabControlPanelEditor.Style.GradientAngle = 90
        Me.TabControlPanelEditor.TabItem = Me.TabItemEditor
        '
        'TabItemEditor
        '
        Me.TabItemEditor.AttachedControl = Me.TabControlPanelEditor
        Me.TabItemEditor.Name = "TabItemEditor"
        resources.ApplyResources(Me.TabItemEditor, "TabItemEditor")
        '
        'TabControlPanelResources
        '
        Me.TabControlPanelResources.Controls.Add(Me.ItemPanel5)
        resources.ApplyResources(Me.TabControlPanelResources, "TabControlPanelResources")
        Me.TabControlPanelResources.Name = "TabControlPanelResources"
        Me.TabControlPanelResources.Style.BackColor1.Color = System.Drawing.SystemColors.Control
        Me.TabControlPanelResources.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.TabControlPanelResources.Style.BorderColor.Color = System.Drawing.SystemColors.ControlDark
        Me.TabControlPanelResources.Style.BorderSide = DevComponents.DotNetBar.eBorderSide.Left Or DevComponents.DotNetBar.eBorderSide.Right Or DevComponents.DotNetBar.eBorderSide.Bottom
        Me.TabControlPanelResources.Style.GradientAngle = 90
        Me.TabControlPanelResources.TabItem = Me.TabItemResources
        '
        'ItemPanel5
        '
        Me.ItemPanel5.BackgroundStyle.Class = "ItemPanel"
        Me.ItemPanel5.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ItemPanel5.ContainerControlProcessDialogKey = True
        Me.ItemPanel5.Controls.Add(Me.OptionResources1)
        Me.ItemPanel5.Controls.Add(Me.PanelEx7)
        resources.ApplyResources(Me.ItemPanel5, "ItemPanel5")
        Me.ItemPanel5.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.ItemPanel5.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.ItemPanel5.Name = "ItemPanel5"
        '
        'OptionResources1
        '
        Me.OptionResources1.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.OptionResources1, "OptionResources1")
        Me.OptionResources1.Name = "OptionResources1"
        '
        'PanelEx7
        '
        resources.ApplyResources(Me.PanelEx7, "PanelEx7")
        Me.PanelEx7.CanvasColor = System.Drawing.SystemColors.Control
        Me.PanelEx7.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.PanelEx7.Name = "PanelEx7"
        Me.PanelEx7.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.PanelEx7.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        Me.PanelEx7.Style.BackColor2.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground2
        Me.PanelEx7.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.PanelEx7.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.PanelEx7.Style.BorderSide = DevComponents.DotNetBar.eBorderSide.None
        Me.PanelEx7.Style.BorderWidth = 0
        Me.PanelEx7.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.PanelEx7.Style.GradientAngle = 45
        '
        'TabItemResources
        '
        Me.TabItemResources.AttachedControl = Me.TabControlPanelResources
        Me.TabItemResources.Name = "TabItemResources"
        resources.ApplyResources(Me.TabItemResources, "TabItemResources")
        '
        'TabControlPanelConsole
        '
        Me.TabControlPanelConsole.Controls.Add(Me.ItemPanelConsole)
        resources.ApplyResources(Me.TabControlPanelConsole, "TabControlPanelConsole")
        Me.TabControlPanelConsole.Name = "TabControlPanelConsole"
        Me.TabControlPanelConsole.Style.BackColor1.Color = System.Drawing.SystemColors.Control
        Me.TabControlPanelConsole.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.TabControlPanelConsole.Style.BorderColor.Color = System.Drawing.SystemColors.ControlDark
        Me.TabControlPanelConsole.Style.BorderSide = DevComponents.DotNetBar.eBorderSide.Left Or DevComponents.DotNetBar.eBorderSide.Right Or DevComponents.DotNetBar.eBorderSide.Bottom
        Me.TabControlPanelConsole.Style.GradientAngle = 90
        Me.TabControlPanelConsole.TabItem = Me.TabItemConsole
        '
        'TabItemConsole
        '
        Me.TabItemConsole.AttachedControl = Me.TabControlPanelConsole
        Me.TabItemConsole.Name = "TabItemConsole"
        resources.ApplyResources(Me.TabItemConsole, "TabItemConsole")
        '
        'TabControlPanelQuickClick
        '
        Me.TabControlPanelQuickClick.Controls.Add(Me.ItemPanelQuickClick)
        resources.ApplyResources(Me.TabControlPanelQuickClick, "TabControlPanelQuickClick")
        Me.TabControlPanelQuickClick.Name = "TabControlPanelQuickClick"
        Me.TabControlPanelQuickClick.Style.BackColor1.Color = System.Drawing.SystemColors.Control
        Me.TabControlPanelQuickClick.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.TabControlPanelQuickClick.Style.BorderColor.Color = System.Drawing.SystemColors.ControlDark
        Me.TabControlPanelQuickClick.Style.BorderSide = DevComponents.DotNetBar.eBorderSide.Left Or DevComponents.DotNetBar.eBorderSide.Right Or DevComponents.DotNetBar.eBorderSide.Bottom
        Me.TabControlPanelQuickClick.Style.GradientAngle = 90
        Me.TabControlPanelQuickClick.TabItem = Me.TabItemQuickClick
        '
        'TabItemQuickClick
        '
        Me.TabItemQuickClick.AttachedControl = Me.TabControlPanelQuickClick
        Me.TabItemQuickClick.Name = "TabItemQuickClick"
        resources.ApplyResources(Me.TabItemQuickClick, "TabItemQuickClick")
        '
        'TabControlPanelUserSettings
        '
        Me.TabControlPanelUserSettings.Controls.Add(Me.ItemPanelUserSettings)
        resources.ApplyResources(Me.TabControlPanelUserSettings, "TabControlPanelUserSettings")
        Me.TabControlPanelUserSettings.Name = "TabControlPanelUserSettings"
        Me.TabControlPanelUserSettings.Style.BackColor1.Color = System.Drawing.SystemColors.Control
        Me.TabControlPanelUserSettings.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.TabControlPanelUserSettings.Style.BorderColor.Color = System.Drawing.SystemColors.ControlDark
        Me.TabControlPanelUserSettings.Style.BorderSide = DevComponents.DotNetBar.eBorderSide.Left Or DevComponents.DotNetBar.eBorderSide.Right Or DevComponents.DotNetBar.eBorderSide.Bottom
        Me.TabControlPanelUserSettings.Style.GradientAngle = 90
        Me.TabControlPanelUserSettings.TabItem = Me.TabItemUserSettings
        '
        'TabItemUserSettings
        '
        Me.TabItemUserSettings.AttachedControl = Me.TabControlPanelUserSettings
        Me.TabItemUserSettings.Name = "TabItemUserSettings"
        resources.ApplyResources(Me.TabItemUserSettings, "TabItemUserSettings")
        '
        'TabControlPanelEmail
        '
        Me.TabControlPanelEmail.Controls.Add(Me.ItemPanel2)
        resources.ApplyResources(Me.TabControlPanelEmail, "TabControlPanelEmail")
        Me.TabControlPanelEmail.Name = "TabControlPanelEmail"
        Me.TabControlPanelEmail.Style.BackColor1.Color = System.Drawing.SystemColors.Control
        Me.TabControlPanelEmail.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.TabControlPanelEmail.Style.BorderColor.Color = System.Drawing.SystemColors.ControlDark
        Me.TabControlPanelEmail.Style.BorderSide = DevComponents.DotNetBar.eBorderSide.Left Or DevComponents.DotNetBar.eBorderSide.Right Or DevComponents.DotNetBar.eBorderSide.Bottom
        Me.TabControlPanelEmail.Style.GradientAngle = 90
        Me.TabControlPanelEmail.TabItem = Me.TabItemEmail
        '
        'ItemPanel2
        '
        '
        '
        '
        Me.ItemPanel2.BackgroundStyle.BackColor = System.Drawing.Color.White
        Me.ItemPanel2.BackgroundStyle.BorderBottom = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ItemPanel2.BackgroundStyle.BorderBottomWidth = 1
        Me.ItemPanel2.BackgroundStyle.BorderColor = System.Drawing.Color.FromArgb(CType(CType(127, Byte), Integer), CType(CType(157, Byte), Integer), CType(CType(185, Byte), Integer))
        Me.ItemPanel2.BackgroundStyle.BorderLeft = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ItemPanel2.BackgroundStyle.BorderLeftWidth = 1
        Me.ItemPanel2.BackgroundStyle.BorderRight = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ItemPanel2.BackgroundStyle.BorderRightWidth = 1
        Me.ItemPanel2.BackgroundStyle.BorderTop = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ItemPanel2.BackgroundStyle.BorderTopWidth = 1
        Me.ItemPanel2.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ItemPanel2.BackgroundStyle.PaddingBottom = 1
        Me.ItemPanel2.BackgroundStyle.PaddingLeft = 1
        Me.ItemPanel2.BackgroundStyle.PaddingRight = 1
        Me.ItemPanel2.BackgroundStyle.PaddingTop = 1
        Me.ItemPanel2.ContainerControlProcessDialogKey = True
        Me.ItemPanel2.Controls.Add(Me.ControlSMTPEmailConfig1)
        Me.ItemPanel2.Controls.Add(Me.PanelEx8)
        resources.ApplyResources(Me.ItemPanel2, "ItemPanel2")
        Me.ItemPanel2.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ControlContainerItem8})
        Me.ItemPanel2.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.ItemPanel2.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.ItemPanel2.Name = "ItemPanel2"
        '
        'ControlSMTPEmailConfig1
        '
        Me.ControlSMTPEmailConfig1.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.ControlSMTPEmailConfig1, "ControlSMTPEmailConfig1")
        Me.ControlSMTPEmailConfig1.Name = "ControlSMTPEmailConfig1"
        '
        'PanelEx8
        '
        resources.ApplyResources(Me.PanelEx8, "PanelEx8")
        Me.PanelEx8.CanvasColor = System.Drawing.SystemColors.Control
        Me.PanelEx8.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.PanelEx8.Name = "PanelEx8"
        Me.PanelEx8.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.PanelEx8.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        Me.PanelEx8.Style.BackColor2.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground2
        Me.PanelEx8.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.PanelEx8.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.PanelEx8.Style.BorderSide = DevComponents.DotNetBar.eBorderSide.None
        Me.PanelEx8.Style.BorderWidth = 0
        Me.PanelEx8.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.PanelEx8.Style.GradientAngle = 45
        '
        'ControlContainerItem8
        '
        Me.ControlContainerItem8.AllowItemResize = False
        Me.ControlContainerItem8.Control = Me.PanelEx8
        Me.ControlContainerItem8.MenuVisibility = DevComponents.DotNetBar.eMenuVisibility.VisibleAlways
        Me.ControlContainerItem8.Name = "ControlContainerItem8"
        '
        'TabItemEmail
        '
        Me.TabItemEmail.AttachedControl = Me.TabControlPanelEmail
        Me.TabItemEmail.Name = "TabItemEmail"
        resources.ApplyResources(Me.TabItemEmail, "TabItemEmail")
        '
        'TabControlPanel1
        '
        Me.TabControlPanel1.Controls.Add(Me.ItemPanelSharing)
        resources.ApplyResources(Me.TabControlPanel1, "TabControlPanel1")
        Me.TabControlPanel1.Name = "TabControlPanel1"
        Me.TabControlPanel1.Style.BackColor1.Color = System.Drawing.SystemColors.Control
        Me.TabControlPanel1.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.TabControlPanel1.Style.BorderColor.Color = System.Drawing.SystemColors.ControlDark
        Me.TabControlPanel1.Style.BorderSide = DevComponents.DotNetBar.eBorderSide.Left Or DevComponents.DotNetBar.eBorderSide.Right Or DevComponents.DotNetBar.eBorderSide.Bottom
        Me.TabControlPanel1.Style.GradientAngle = 90
        Me.TabControlPanel1.TabItem = Me.TabItemSharing
        '
        'ItemPanelSharing
        '
        '
        '
        '
        Me.ItemPanelSharing.BackgroundStyle.BackColor = System.Drawing.Color.White
        Me.ItemPanelSharing.BackgroundStyle.BorderBottom = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ItemPanelSharing.BackgroundStyle.BorderBottomWidth = 1
        Me.ItemPanelSharing.BackgroundStyle.BorderColor = System.Drawing.Color.FromArgb(CType(CType(127, Byte), Integer), CType(CType(157, Byte), Integer), CType(CType(185, Byte), Integer))
        Me.ItemPanelSharing.BackgroundStyle.BorderLeft = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ItemPanelSharing.BackgroundStyle.BorderLeftWidth = 1
        Me.ItemPanelSharing.BackgroundStyle.BorderRight = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ItemPanelSharing.BackgroundStyle.BorderRightWidth = 1
        Me.ItemPanelSharing.BackgroundStyle.BorderTop = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ItemPanelSharing.BackgroundStyle.BorderTopWidth = 1
        Me.ItemPanelSharing.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ItemPanelSharing.BackgroundStyle.PaddingBottom = 1
        Me.ItemPanelSharing.BackgroundStyle.PaddingLeft = 1
        Me.ItemPanelSharing.BackgroundStyle.PaddingRight = 1
        Me.ItemPanelSharing.BackgroundStyle.PaddingTop = 1
        Me.ItemPanelSharing.ContainerControlProcessDialogKey = True
        Me.ItemPanelSharing.Controls.Add(Me.PanelExSharing)
        resources.ApplyResources(Me.ItemPanelSharing, "ItemPanelSharing")
        Me.ItemPanelSharing.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ControlContainerItem9, Me.LabelItem27, Me.ItemContainerCollaborationShared})
        Me.ItemPanelSharing.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.ItemPanelSharing.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.ItemPanelSharing.Name = "ItemPanelSharing"
        '
        'PanelExSharing
        '
        resources.ApplyResources(Me.PanelExSharing, "PanelExSharing")
        Me.PanelExSharing.CanvasColor = System.Drawing.SystemColors.Control
        Me.PanelExSharing.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.PanelExSharing.Name = "PanelExSharing"
        Me.PanelExSharing.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.PanelExSharing.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        Me.PanelExSharing.Style.BackColor2.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground2
        Me.PanelExSharing.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.PanelExSharing.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.PanelExSharing.Style.BorderSide = DevComponents.DotNetBar.eBorderSide.None
        Me.PanelExSharing.Style.BorderWidth = 0
        Me.PanelExSharing.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.PanelExSharing.Style.GradientAngle = 45
        '
        'ControlContainerItem9
        '
        Me.ControlContainerItem9.AllowItemResize = False
        Me.ControlContainerItem9.Control = Me.PanelExSharing
        Me.ControlContainerItem9.MenuVisibility = DevComponents.DotNetBar.eMenuVisibility.VisibleAlways
        Me.ControlContainerItem9.Name = "ControlContainerItem9"
        '
        'LabelItem27
        '
        Me.LabelItem27.BackColor = System.Drawing.Color.FromArgb(CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer))
        Me.LabelItem27.BorderSide = DevComponents.DotNetBar.eBorderSide.Bottom
        Me.LabelItem27.BorderType = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.LabelItem27.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelItem27.Name = "LabelItem27"
        Me.LabelItem27.PaddingBottom = 1
        Me.LabelItem27.PaddingLeft = 3
        Me.LabelItem27.PaddingRight = 3
        Me.LabelItem27.PaddingTop = 1
        Me.LabelItem27.SingleLineColor = System.Drawing.Color.FromArgb(CType(CType(197, Byte), Integer), CType(CType(197, Byte), Integer), CType(CType(197, Byte), Integer))
        resources.ApplyResources(Me.LabelItem27, "LabelItem27")
        '
        'ItemContainerCollaborationShared
        '
        '
        '
        '
        Me.ItemContainerCollaborationShared.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ItemContainerCollaborationShared.MultiLine = True
        Me.ItemContainerCollaborationShared.Name = "ItemContainerCollaborationShared"
        Me.ItemContainerCollaborationShared.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.TextBoxItemShareDir, Me.ButtonItemBrowseShare})
        resources.ApplyResources(Me.ItemContainerCollaborationShared, "ItemContainerCollaborationShared")
        '
        '
        '
        Me.ItemContainerCollaborationShared.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'TextBoxItemShareDir
        '
        Me.TextBoxItemShareDir.AlwaysShowCaption = True
        resources.ApplyResources(Me.TextBoxItemShareDir, "TextBoxItemShareDir")
        Me.TextBoxItemShareDir.Name = "TextBoxItemShareDir"
        Me.TextBoxItemShareDir.TextBoxWidth = 300
        Me.TextBoxItemShareDir.WatermarkBehavior = DevComponents.DotNetBar.eWatermarkBehavior.HideNonEmpty
        Me.TextBoxItemShareDir.WatermarkColor = System.Drawing.SystemColors.GrayText
        Me.TextBoxItemShareDir.WatermarkFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        '
        'ButtonItemBrowseShare
        '
        Me.ButtonItemBrowseShare.FontBold = True
        Me.ButtonItemBrowseShare.HotFontBold = True
        Me.ButtonItemBrowseShare.Name = "ButtonItemBrowseShare"
        resources.ApplyResources(Me.ButtonItemBrowseShare, "ButtonItemBrowseShare")
        '
        'TabItemSharing
        '
        Me.TabItemSharing.AttachedControl = Me.TabControlPanel1
        Me.TabItemSharing.Name = "TabItemSharing"
        resources.ApplyResources(Me.TabItemSharing, "TabItemSharing")
        '
        'TabControlPanel2
        '
        Me.TabControlPanel2.Controls.Add(Me.ItemPanel3)
        resources.ApplyResources(Me.TabControlPanel2, "TabControlPanel2")
        Me.TabControlPanel2.Name = "TabControlPanel2"
        Me.TabControlPanel2.Style.BackColor1.Color = System.Drawing.SystemColors.Control
        Me.TabControlPanel2.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.TabControlPanel2.Style.BorderColor.Color = System.Drawing.SystemColors.ControlDark
        Me.TabControlPanel2.Style.BorderSide = DevComponents.DotNetBar.eBorderSide.Left Or DevComponents.DotNetBar.eBorderSide.Right Or DevComponents.DotNetBar.eBorderSide.Bottom
        Me.TabControlPanel2.Style.GradientAngle = 90
        Me.TabControlPanel2.TabItem = Me.TabItemSCC
        '
        'ItemPanel3
        '
        '
        '
        '
        Me.ItemPanel3.BackgroundStyle.BackColor = System.Drawing.Color.White
        Me.ItemPanel3.BackgroundStyle.BorderBottom = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ItemPanel3.BackgroundStyle.BorderBottomWidth = 1
        Me.ItemPanel3.BackgroundStyle.BorderColor = System.Drawing.Color.FromArgb(CType(CType(127, Byte), Integer), CType(CType(157, Byte), Integer), CType(CType(185, Byte), Integer))
        Me.ItemPanel3.BackgroundStyle.BorderLeft = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ItemPanel3.BackgroundStyle.BorderLeftWidth = 1
        Me.ItemPanel3.BackgroundStyle.BorderRight = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ItemPanel3.BackgroundStyle.BorderRightWidth = 1
        Me.ItemPanel3.BackgroundStyle.BorderTop = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.ItemPanel3.BackgroundStyle.BorderTopWidth = 1
        Me.ItemPanel3.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ItemPanel3.BackgroundStyle.PaddingBottom = 1
        Me.ItemPanel3.BackgroundStyle.PaddingLeft = 1
        Me.ItemPanel3.BackgroundStyle.PaddingRight = 1
        Me.ItemPanel3.BackgroundStyle.PaddingTop = 1
        Me.ItemPanel3.ContainerControlProcessDialogKey = True
        Me.ItemPanel3.Controls.Add(Me.PanelEx9)
        resources.ApplyResources(Me.ItemPanel3, "ItemPanel3")
        Me.ItemPanel3.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ControlContainerItem11, Me.LabelItem7, Me.ItemContainer14, Me.ItemContainer4})
        Me.ItemPanel3.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.ItemPanel3.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.ItemPanel3.Name = "ItemPanel3"
        '
        'PanelEx9
        '
        resources.ApplyResources(Me.PanelEx9, "PanelEx9")
        Me.PanelEx9.CanvasColor = System.Drawing.SystemColors.Control
        Me.PanelEx9.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        Me.PanelEx9.Name = "PanelEx9"
        Me.PanelEx9.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.PanelEx9.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        Me.PanelEx9.Style.BackColor2.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground2
        Me.PanelEx9.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.PanelEx9.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.PanelEx9.Style.BorderSide = DevComponents.DotNetBar.eBorderSide.None
        Me.PanelEx9.Style.BorderWidth = 0
        Me.PanelEx9.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.PanelEx9.Style.GradientAngle = 45
        '
        'ControlContainerItem11
        '
        Me.ControlContainerItem11.AllowItemResize = False
        Me.ControlContainerItem11.Control = Me.PanelEx9
        Me.ControlContainerItem11.MenuVisibility = DevComponents.DotNetBar.eMenuVisibility.VisibleAlways
        Me.ControlContainerItem11.Name = "ControlContainerItem11"
        '
        'LabelItem7
        '
        Me.LabelItem7.BackColor = System.Drawing.Color.FromArgb(CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer))
        Me.LabelItem7.BorderSide = DevComponents.DotNetBar.eBorderSide.Bottom
        Me.LabelItem7.BorderType = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.LabelItem7.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelItem7.Name = "LabelItem7"
        Me.LabelItem7.PaddingBottom = 1
        Me.LabelItem7.PaddingLeft = 3
        Me.LabelItem7.PaddingRight = 3
        Me.LabelItem7.PaddingTop = 1
        Me.LabelItem7.SingleLineColor = System.Drawing.Color.FromArgb(CType(CType(197, Byte), Integer), CType(CType(197, Byte), Integer), CType(CType(197, Byte), Integer))
        resources.ApplyResources(Me.LabelItem7, "LabelItem7")
        '
        'ItemContainer14
        '
        '
        '
        '
        Me.ItemContainer14.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ItemContainer14.Name = "ItemContainer14"
        Me.ItemContainer14.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.LabelItem42})
        '
        '
        '
        Me.ItemContainer14.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'LabelItem42
        '
        Me.LabelItem42.Name = "LabelItem42"
        resources.ApplyResources(Me.LabelItem42, "LabelItem42")
        Me.LabelItem42.TextAlignment = System.Drawing.StringAlignment.Center
        '
        'ItemContainer4
        '
        '
        '
        '
        Me.ItemContainer4.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ItemContainer4.Name = "ItemContainer4"
        Me.ItemContainer4.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ComboBoxItemSCCList})
        '
        '
        '
        Me.ItemContainer4.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'ComboBoxItemSCCList
        '
        Me.ComboBoxItemSCCList.ComboWidth = 400
        Me.ComboBoxItemSCCList.DropDownHeight = 106
        Me.ComboBoxItemSCCList.DropDownWidth = 400
        Me.ComboBoxItemSCCList.Name = "ComboBoxItemSCCList"
        '
        'TabItemSCC
        '
        Me.TabItemSCC.AttachedControl = Me.TabControlPanel2
        Me.TabItemSCC.Name = "TabItemSCC"
        resources.ApplyResources(Me.TabItemSCC, "TabItemSCC")
        '
        'ControlContainerItem10
        '
        Me.ControlContainerItem10.AllowItemResize = False
        Me.ControlContainerItem10.MenuVisibility = DevComponents.DotNetBar.eMenuVisibility.VisibleAlways
        Me.ControlContainerItem10.Name = "ControlContainerItem10"
        '
        'LabelItem23
        '
        Me.LabelItem23.BackColor = System.Drawing.Color.FromArgb(CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer))
        Me.LabelItem23.BorderSide = DevComponents.DotNetBar.eBorderSide.Bottom
        Me.LabelItem23.BorderType = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.LabelItem23.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelItem23.Name = "LabelItem23"
        Me.LabelItem23.PaddingBottom = 1
        Me.LabelItem23.PaddingLeft = 3
        Me.LabelItem23.PaddingRight = 3
        Me.LabelItem23.PaddingTop = 1
        Me.LabelItem23.SingleLineColor = System.Drawing.Color.FromArgb(CType(CType(197, Byte), Integer), CType(CType(197, Byte), Integer), CType(CType(197, Byte), Integer))
        '
        'ControlContainerItem7
        '
        Me.ControlContainerItem7.AllowItemResize = False
        Me.ControlContainerItem7.MenuVisibility = DevComponents.DotNetBar.eMenuVisibility.VisibleAlways
        Me.ControlContainerItem7.Name = "ControlContainerItem7"
        '
        'FolderBrowserDialog1
        '
        resources.ApplyResources(Me.FolderBrowserDialog1, "FolderBrowserDialog1")
        Me.FolderBrowserDialog1.ShowNewFolderButton = False
        '
        'TabItem1
        '
        Me.TabItem1.AttachedControl = Me.TabControlPanel1
        Me.TabItem1.Name = "TabItem1"
        resources.ApplyResources(Me.TabItem1, "TabItem1")
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.Cancel_Button)
        Me.Panel1.Controls.Add(Me.OK_Button)
        resources.ApplyResources(Me.Panel1, "Panel1")
        Me.Panel1.Name = "Panel1"
        '
        'dlgGeneralOptions
        '
        Me.AcceptButton = Me.OK_Button
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.CancelButton = Me.Cancel_Button
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.ItemPanel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgGeneralOptions"
        Me.ShowInTaskbar = False
        Me.TopMost = True
        Me.ItemPanelIntellisense.ResumeLayout(False)
        Me.ItemPanelStartup.ResumeLayout(False)
        Me.ItemPanelAppearance.ResumeLayout(False)
        Me.ItemPanelUserSettings.ResumeLayout(False)
        Me.ItemPanelConsole.ResumeLayout(False)
        Me.ItemPanelQuickClick.ResumeLayout(False)
        CType(Me.TabControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabControl1.ResumeLayout(False)
        Me.TabControlPanelCodeComplete.ResumeLayout(False)
        Me.TabControlPanelStartup.ResumeLayout(False)
        Me.TabControlPanelEditor.ResumeLayout(False)
        Me.TabControlPanelResources.ResumeLayout(False)
        Me.ItemPanel5.ResumeLayout(False)
        Me.TabControlPanelConsole.ResumeLayout(False)
        Me.TabControlPanelQuickClick.ResumeLayout(False)
        Me.TabControlPanelUserSettings.ResumeLayout(False)
        Me.TabControlPanelEmail.ResumeLayout(False)
        Me.ItemPanel2.ResumeLayout(False)
        Me.TabControlPanel1.ResumeLayout(False)
        Me.ItemPanelSharing.ResumeLayout(False)
        Me.TabControlPanel2.ResumeLayout(False)
        Me.ItemPanel3.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub


End Class
