Imports ActiproSoftware.WinUICore
Imports ActiproSoftware.Products.SyntaxEditor
Namespace Components.Editor.EditorBaseControl
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FindReplaceForm2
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
		Me.components = New System.ComponentModel.Container()
		Me.findInsertButton1 = New DevComponents.DotNetBar.ButtonX()
		Me.Label4 = New DevComponents.DotNetBar.LabelX()
		Me.cmdFindInCurrentDoc = New DevComponents.DotNetBar.ButtonX()
		Me.cmdFindInAllOpenedDocs = New DevComponents.DotNetBar.ButtonX()
		Me.findButton1 = New DevComponents.DotNetBar.ButtonX()
		Me.cbFind1 = New DevComponents.DotNetBar.Controls.ComboBoxEx()
		Me.ComboItem4 = New DevComponents.Editors.ComboItem()
		Me.findInsertButton2 = New DevComponents.DotNetBar.ButtonX()
		Me.replaceWithLabel = New DevComponents.DotNetBar.LabelX()
		Me.findWhatLabel = New DevComponents.DotNetBar.LabelX()
		Me.cbReplace1 = New DevComponents.DotNetBar.Controls.ComboBoxEx()
		Me.ComboItem3 = New DevComponents.Editors.ComboItem()
		Me.cmdReplaceInAllOpenDocs = New DevComponents.DotNetBar.ButtonX()
		Me.cmdReplaceAll = New DevComponents.DotNetBar.ButtonX()
		Me.replaceButton = New DevComponents.DotNetBar.ButtonX()
		Me.findButton2 = New DevComponents.DotNetBar.ButtonX()
		Me.cbFind2 = New DevComponents.DotNetBar.Controls.ComboBoxEx()
		Me.ComboItem1 = New DevComponents.Editors.ComboItem()
		Me.txtStartPath = New DevComponents.DotNetBar.Controls.ComboBoxEx()
		Me.ComboItem5 = New DevComponents.Editors.ComboItem()
		Me.chkInAllSubfolders = New DevComponents.DotNetBar.Controls.CheckBoxX()
		Me.cmdBrowse = New DevComponents.DotNetBar.ButtonX()
		Me.Label5 = New DevComponents.DotNetBar.LabelX()
		Me.Label3 = New DevComponents.DotNetBar.LabelX()
		Me.cbFilters = New DevComponents.DotNetBar.Controls.ComboBoxEx()
		Me.findInsertButton3 = New DevComponents.DotNetBar.ButtonX()
		Me.Label2 = New DevComponents.DotNetBar.LabelX()
		Me.cmdFindAll = New DevComponents.DotNetBar.ButtonX()
		Me.cbFind3 = New DevComponents.DotNetBar.Controls.ComboBoxEx()
		Me.ComboItem2 = New DevComponents.Editors.ComboItem()
		Me.searchHiddenTextCheckBox = New DevComponents.DotNetBar.Controls.CheckBoxX()
		Me.searchInSelectionCheckBox = New DevComponents.DotNetBar.Controls.CheckBoxX()
		Me.cmdClose = New DevComponents.DotNetBar.ButtonX()
		Me.searchUpCheckBox = New DevComponents.DotNetBar.Controls.CheckBoxX()
		Me.matchWholeWordCheckBox = New DevComponents.DotNetBar.Controls.CheckBoxX()
		Me.matchCaseCheckBox = New DevComponents.DotNetBar.Controls.CheckBoxX()
		Me.searchTypeDropDownList = New DevComponents.DotNetBar.Controls.ComboBoxEx()
		Me.searchTypeCheckBox = New DevComponents.DotNetBar.Controls.CheckBoxX()
		Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
		Me.tabControl = New DevComponents.DotNetBar.TabControl()
		Me.TabControlPanel3 = New DevComponents.DotNetBar.TabControlPanel()
		Me.LabelXFilename = New DevComponents.DotNetBar.LabelX()
		Me.tabFindInFiles = New DevComponents.DotNetBar.TabItem(Me.components)
		Me.TabControlPanel1 = New DevComponents.DotNetBar.TabControlPanel()
		Me.tabFind = New DevComponents.DotNetBar.TabItem(Me.components)
		Me.TabControlPanel2 = New DevComponents.DotNetBar.TabControlPanel()
		Me.tabReplace = New DevComponents.DotNetBar.TabItem(Me.components)
		CType(Me.tabControl, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.tabControl.SuspendLayout()
		Me.TabControlPanel3.SuspendLayout()
		Me.TabControlPanel1.SuspendLayout()
		Me.TabControlPanel2.SuspendLayout()
		Me.SuspendLayout()
		'
		'findInsertButton1
		'
		Me.findInsertButton1.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
		Me.findInsertButton1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.findInsertButton1.Enabled = False
		Me.findInsertButton1.ImeMode = System.Windows.Forms.ImeMode.NoControl
		Me.findInsertButton1.Location = New System.Drawing.Point(354, 2)
		Me.findInsertButton1.Name = "findInsertButton1"
		Me.findInsertButton1.Size = New System.Drawing.Size(20, 22)
		Me.findInsertButton1.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
		Me.findInsertButton1.TabIndex = 74
		Me.findInsertButton1.Text = ">"
		'
		'Label4
		'
		Me.Label4.AutoSize = True
		Me.Label4.BackColor = System.Drawing.Color.Transparent
		Me.Label4.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
		Me.Label4.ImeMode = System.Windows.Forms.ImeMode.NoControl
		Me.Label4.Location = New System.Drawing.Point(22, 7)
		Me.Label4.Name = "Label4"
		Me.Label4.Size = New System.Drawing.Size(53, 15)
		Me.Label4.Style = DevComponents.DotNetBar.eDotNetBarStyle.Metro
		Me.Label4.TabIndex = 72
		Me.Label4.Text = "Find what:"
		'
		'cmdFindInCurrentDoc
		'
		Me.cmdFindInCurrentDoc.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
		Me.cmdFindInCurrentDoc.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.cmdFindInCurrentDoc.ImeMode = System.Windows.Forms.ImeMode.NoControl
		Me.cmdFindInCurrentDoc.Location = New System.Drawing.Point(380, 33)
		Me.cmdFindInCurrentDoc.Name = "cmdFindInCurrentDoc"
		Me.cmdFindInCurrentDoc.Size = New System.Drawing.Size(134, 40)
		Me.cmdFindInCurrentDoc.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
		Me.cmdFindInCurrentDoc.TabIndex = 7
		Me.cmdFindInCurrentDoc.Text = "Find in &Current Document"
		'
		'cmdFindInAllOpenedDocs
		'
		Me.cmdFindInAllOpenedDocs.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
		Me.cmdFindInAllOpenedDocs.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.cmdFindInAllOpenedDocs.ImeMode = System.Windows.Forms.ImeMode.NoControl
		Me.cmdFindInAllOpenedDocs.Location = New System.Drawing.Point(380, 79)
		Me.cmdFindInAllOpenedDocs.Name = "cmdFindInAllOpenedDocs"
		Me.cmdFindInAllOpenedDocs.Size = New System.Drawing.Size(134, 41)
		Me.cmdFindInAllOpenedDocs.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
		Me.cmdFindInAllOpenedDocs.TabIndex = 8
		Me.cmdFindInAllOpenedDocs.Text = "Find in All &Opened Documents"
		'
		'findButton1
		'
		Me.findButton1.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
		Me.findButton1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.findButton1.ImeMode = System.Windows.Forms.ImeMode.NoControl
		Me.findButton1.Location = New System.Drawing.Point(380, 4)
		Me.findButton1.Name = "findButton1"
		Me.findButton1.Size = New System.Drawing.Size(134, 23)
		Me.findButton1.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
		Me.findButton1.TabIndex = 6
		Me.findButton1.Text = "&Find Next"
		'
		'cbFind1
		'
		Me.cbFind1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.cbFind1.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
		Me.cbFind1.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
		Me.cbFind1.FlatStyle = System.Windows.Forms.FlatStyle.Standard
		Me.cbFind1.Items.AddRange(New Object() {Me.ComboItem4})
		Me.cbFind1.Location = New System.Drawing.Point(84, 4)
		Me.cbFind1.Name = "cbFind1"
		Me.cbFind1.Size = New System.Drawing.Size(264, 21)
		Me.cbFind1.Style = DevComponents.DotNetBar.eDotNetBarStyle.Metro
		Me.cbFind1.TabIndex = 5
		'
		'findInsertButton2
		'
		Me.findInsertButton2.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
		Me.findInsertButton2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.findInsertButton2.Enabled = False
		Me.findInsertButton2.ImeMode = System.Windows.Forms.ImeMode.NoControl
		Me.findInsertButton2.Location = New System.Drawing.Point(354, 4)
		Me.findInsertButton2.Name = "findInsertButton2"
		Me.findInsertButton2.Size = New System.Drawing.Size(20, 22)
		Me.findInsertButton2.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
		Me.findInsertButton2.TabIndex = 6
		Me.findInsertButton2.Text = ">"
		'
		'replaceWithLabel
		'
		Me.replaceWithLabel.AutoSize = True
		Me.replaceWithLabel.BackColor = System.Drawing.Color.Transparent
		Me.replaceWithLabel.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
		Me.replaceWithLabel.ImeMode = System.Windows.Forms.ImeMode.NoControl
		Me.replaceWithLabel.Location = New System.Drawing.Point(6, 34)
		Me.replaceWithLabel.Name = "replaceWithLabel"
		Me.replaceWithLabel.Size = New System.Drawing.Size(69, 15)
		Me.replaceWithLabel.Style = DevComponents.DotNetBar.eDotNetBarStyle.Metro
		Me.replaceWithLabel.TabIndex = 21
		Me.replaceWithLabel.Text = "Replace with:"
		'
		'findWhatLabel
		'
		Me.findWhatLabel.AutoSize = True
		Me.findWhatLabel.BackColor = System.Drawing.Color.Transparent
		Me.findWhatLabel.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
		Me.findWhatLabel.ImeMode = System.Windows.Forms.ImeMode.NoControl
		Me.findWhatLabel.Location = New System.Drawing.Point(22, 7)
		Me.findWhatLabel.Name = "findWhatLabel"
		Me.findWhatLabel.Size = New System.Drawing.Size(53, 15)
		Me.findWhatLabel.Style = DevComponents.DotNetBar.eDotNetBarStyle.Metro
		Me.findWhatLabel.TabIndex = 18
		Me.findWhatLabel.Text = "Find what:"
		'
		'cbReplace1
		'
		Me.cbReplace1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.cbReplace1.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
		Me.cbReplace1.FlatStyle = System.Windows.Forms.FlatStyle.Standard
		Me.cbReplace1.Items.AddRange(New Object() {Me.ComboItem3})
		Me.cbReplace1.Location = New System.Drawing.Point(84, 31)
		Me.cbReplace1.Name = "cbReplace1"
		Me.cbReplace1.Size = New System.Drawing.Size(263, 21)
		Me.cbReplace1.Style = DevComponents.DotNetBar.eDotNetBarStyle.Metro
		Me.cbReplace1.TabIndex = 7
		'
		'cmdReplaceInAllOpenDocs
		'
		Me.cmdReplaceInAllOpenDocs.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
		Me.cmdReplaceInAllOpenDocs.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.cmdReplaceInAllOpenDocs.Enabled = False
		Me.cmdReplaceInAllOpenDocs.ImeMode = System.Windows.Forms.ImeMode.NoControl
		Me.cmdReplaceInAllOpenDocs.Location = New System.Drawing.Point(380, 88)
		Me.cmdReplaceInAllOpenDocs.Name = "cmdReplaceInAllOpenDocs"
		Me.cmdReplaceInAllOpenDocs.Size = New System.Drawing.Size(134, 43)
		Me.cmdReplaceInAllOpenDocs.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
		Me.cmdReplaceInAllOpenDocs.TabIndex = 11
		Me.cmdReplaceInAllOpenDocs.Text = "Replace All in All &Opened Documents"
		'
		'cmdReplaceAll
		'
		Me.cmdReplaceAll.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
		Me.cmdReplaceAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.cmdReplaceAll.Enabled = False
		Me.cmdReplaceAll.ImeMode = System.Windows.Forms.ImeMode.NoControl
		Me.cmdReplaceAll.Location = New System.Drawing.Point(380, 59)
		Me.cmdReplaceAll.Name = "cmdReplaceAll"
		Me.cmdReplaceAll.Size = New System.Drawing.Size(134, 23)
		Me.cmdReplaceAll.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
		Me.cmdReplaceAll.TabIndex = 10
		Me.cmdReplaceAll.Text = "Replace &All"
		'
		'replaceButton
		'
		Me.replaceButton.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
		Me.replaceButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.replaceButton.Enabled = False
		Me.replaceButton.ImeMode = System.Windows.Forms.ImeMode.NoControl
		Me.replaceButton.Location = New System.Drawing.Point(380, 30)
		Me.replaceButton.Name = "replaceButton"
		Me.replaceButton.Size = New System.Drawing.Size(134, 23)
		Me.replaceButton.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
		Me.replaceButton.TabIndex = 9
		Me.replaceButton.Text = "&Replace"
		'
		'findButton2
		'
		Me.findButton2.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
		Me.findButton2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.findButton2.Enabled = False
		Me.findButton2.ImeMode = System.Windows.Forms.ImeMode.NoControl
		Me.findButton2.Location = New System.Drawing.Point(380, 4)
		Me.findButton2.Name = "findButton2"
		Me.findButton2.Size = New System.Drawing.Size(134, 23)
		Me.findButton2.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
		Me.findButton2.TabIndex = 8
		Me.findButton2.Text = "&Find Next"
		'
		'cbFind2
		'
		Me.cbFind2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.cbFind2.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
		Me.cbFind2.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
		Me.cbFind2.FlatStyle = System.Windows.Forms.FlatStyle.Standard
		Me.cbFind2.Items.AddRange(New Object() {Me.ComboItem1})
		Me.cbFind2.Location = New System.Drawing.Point(84, 4)
		Me.cbFind2.Name = "cbFind2"
		Me.cbFind2.Size = New System.Drawing.Size(264, 21)
		Me.cbFind2.Style = DevComponents.DotNetBar.eDotNetBarStyle.Metro
		Me.cbFind2.TabIndex = 5
		'
		'txtStartPath
		'
		Me.txtStartPath.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
		Me.txtStartPath.FlatStyle = System.Windows.Forms.FlatStyle.Standard
		Me.txtStartPath.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.txtStartPath.Items.AddRange(New Object() {Me.ComboItem5})
		Me.txtStartPath.Location = New System.Drawing.Point(84, 58)
		Me.txtStartPath.Name = "txtStartPath"
		Me.txtStartPath.Size = New System.Drawing.Size(264, 21)
		Me.txtStartPath.Style = DevComponents.DotNetBar.eDotNetBarStyle.Metro
		Me.txtStartPath.TabIndex = 8
		'
		'chkInAllSubfolders
		'
		Me.chkInAllSubfolders.BackColor = System.Drawing.Color.Transparent
		Me.chkInAllSubfolders.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
		Me.chkInAllSubfolders.Checked = True
		Me.chkInAllSubfolders.CheckState = System.Windows.Forms.CheckState.Checked
		Me.chkInAllSubfolders.CheckValue = "Y"
		Me.chkInAllSubfolders.ImeMode = System.Windows.Forms.ImeMode.NoControl
		Me.chkInAllSubfolders.Location = New System.Drawing.Point(84, 85)
		Me.chkInAllSubfolders.Name = "chkInAllSubfolders"
		Me.chkInAllSubfolders.Size = New System.Drawing.Size(122, 15)
		Me.chkInAllSubfolders.TabIndex = 59
		Me.chkInAllSubfolders.Text = "In all sub-folders"
		'
		'cmdBrowse
		'
		Me.cmdBrowse.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
		Me.cmdBrowse.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.cmdBrowse.ImeMode = System.Windows.Forms.ImeMode.NoControl
		Me.cmdBrowse.Location = New System.Drawing.Point(353, 58)
		Me.cmdBrowse.Name = "cmdBrowse"
		Me.cmdBrowse.Size = New System.Drawing.Size(20, 22)
		Me.cmdBrowse.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
		Me.cmdBrowse.TabIndex = 9
		Me.cmdBrowse.Text = "..."
		'
		'Label5
		'
		Me.Label5.AutoSize = True
		Me.Label5.BackColor = System.Drawing.Color.Transparent
		Me.Label5.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
		Me.Label5.ImeMode = System.Windows.Forms.ImeMode.NoControl
		Me.Label5.Location = New System.Drawing.Point(27, 61)
		Me.Label5.Name = "Label5"
		Me.Label5.Size = New System.Drawing.Size(50, 15)
		Me.Label5.TabIndex = 56
		Me.Label5.Text = "Directory:"
		'
		'Label3
		'
		Me.Label3.AutoSize = True
		Me.Label3.BackColor = System.Drawing.Color.Transparent
		Me.Label3.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
		Me.Label3.ImeMode = System.Windows.Forms.ImeMode.NoControl
		Me.Label3.Location = New System.Drawing.Point(41, 34)
		Me.Label3.Name = "Label3"
		Me.Label3.Size = New System.Drawing.Size(36, 15)
		Me.Label3.TabIndex = 54
		Me.Label3.Text = "Filters:"
		'
		'cbFilters
		'
		Me.cbFilters.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.cbFilters.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
		Me.cbFilters.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
		Me.cbFilters.FlatStyle = System.Windows.Forms.FlatStyle.Standard
		Me.cbFilters.Items.AddRange(New Object() {"*.*", "*.bat", "*.cmd", "*.cs", "*.htm", "*.ps1", "*.ps1xml", "*.psd1", "*.psm1", "*.snippet", "*.txt", "*.vb", "*.vbs", "*.xml"})
		Me.cbFilters.Location = New System.Drawing.Point(84, 31)
		Me.cbFilters.Name = "cbFilters"
		Me.cbFilters.Size = New System.Drawing.Size(263, 21)
		Me.cbFilters.Sorted = True
		Me.cbFilters.Style = DevComponents.DotNetBar.eDotNetBarStyle.Metro
		Me.cbFilters.TabIndex = 7
		Me.cbFilters.Text = "*.ps1"
		'
		'findInsertButton3
		'
		Me.findInsertButton3.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
		Me.findInsertButton3.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.findInsertButton3.Enabled = False
		Me.findInsertButton3.ImeMode = System.Windows.Forms.ImeMode.NoControl
		Me.findInsertButton3.Location = New System.Drawing.Point(354, 4)
		Me.findInsertButton3.Name = "findInsertButton3"
		Me.findInsertButton3.Size = New System.Drawing.Size(20, 22)
		Me.findInsertButton3.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
		Me.findInsertButton3.TabIndex = 6
		Me.findInsertButton3.Text = ">"
		'
		'Label2
		'
		Me.Label2.AutoSize = True
		Me.Label2.BackColor = System.Drawing.Color.Transparent
		Me.Label2.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
		Me.Label2.ImeMode = System.Windows.Forms.ImeMode.NoControl
		Me.Label2.Location = New System.Drawing.Point(22, 7)
		Me.Label2.Name = "Label2"
		Me.Label2.Size = New System.Drawing.Size(53, 15)
		Me.Label2.TabIndex = 36
		Me.Label2.Text = "Find what:"
		'
		'cmdFindAll
		'
		Me.cmdFindAll.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
		Me.cmdFindAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.cmdFindAll.Enabled = False
		Me.cmdFindAll.ImeMode = System.Windows.Forms.ImeMode.NoControl
		Me.cmdFindAll.Location = New System.Drawing.Point(379, 4)
		Me.cmdFindAll.Name = "cmdFindAll"
		Me.cmdFindAll.Size = New System.Drawing.Size(134, 23)
		Me.cmdFindAll.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
		Me.cmdFindAll.TabIndex = 10
		Me.cmdFindAll.Text = "&Find All"
		'
		'cbFind3
		'
		Me.cbFind3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.cbFind3.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
		Me.cbFind3.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
		Me.cbFind3.FlatStyle = System.Windows.Forms.FlatStyle.Standard
		Me.cbFind3.Items.AddRange(New Object() {Me.ComboItem2})
		Me.cbFind3.Location = New System.Drawing.Point(84, 4)
		Me.cbFind3.Name = "cbFind3"
		Me.cbFind3.Size = New System.Drawing.Size(264, 21)
		Me.cbFind3.Style = DevComponents.DotNetBar.eDotNetBarStyle.Metro
		Me.cbFind3.TabIndex = 5
		'
		'searchHiddenTextCheckBox
		'
		Me.searchHiddenTextCheckBox.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
		Me.searchHiddenTextCheckBox.Checked = True
		Me.searchHiddenTextCheckBox.CheckState = System.Windows.Forms.CheckState.Checked
		Me.searchHiddenTextCheckBox.CheckValue = "Y"
		Me.searchHiddenTextCheckBox.ImeMode = System.Windows.Forms.ImeMode.NoControl
		Me.searchHiddenTextCheckBox.Location = New System.Drawing.Point(203, 222)
		Me.searchHiddenTextCheckBox.Name = "searchHiddenTextCheckBox"
		Me.searchHiddenTextCheckBox.Size = New System.Drawing.Size(156, 15)
		Me.searchHiddenTextCheckBox.Style = DevComponents.DotNetBar.eDotNetBarStyle.Metro
		Me.searchHiddenTextCheckBox.TabIndex = 15
		Me.searchHiddenTextCheckBox.Text = "Search hidden text"
		'
		'searchInSelectionCheckBox
		'
		Me.searchInSelectionCheckBox.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
		Me.searchInSelectionCheckBox.ImeMode = System.Windows.Forms.ImeMode.NoControl
		Me.searchInSelectionCheckBox.Location = New System.Drawing.Point(203, 243)
		Me.searchInSelectionCheckBox.Name = "searchInSelectionCheckBox"
		Me.searchInSelectionCheckBox.Size = New System.Drawing.Size(156, 19)
		Me.searchInSelectionCheckBox.Style = DevComponents.DotNetBar.eDotNetBarStyle.Metro
		Me.searchInSelectionCheckBox.TabIndex = 16
		Me.searchInSelectionCheckBox.Text = "Search in selection"
		'
		'cmdClose
		'
		Me.cmdClose.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
		Me.cmdClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.cmdClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.cmdClose.ImeMode = System.Windows.Forms.ImeMode.NoControl
		Me.cmdClose.Location = New System.Drawing.Point(400, 272)
		Me.cmdClose.Name = "cmdClose"
		Me.cmdClose.Size = New System.Drawing.Size(133, 23)
		Me.cmdClose.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
		Me.cmdClose.TabIndex = 19
		Me.cmdClose.Text = "Close"
		'
		'searchUpCheckBox
		'
		Me.searchUpCheckBox.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
		Me.searchUpCheckBox.ImeMode = System.Windows.Forms.ImeMode.NoControl
		Me.searchUpCheckBox.Location = New System.Drawing.Point(203, 201)
		Me.searchUpCheckBox.Name = "searchUpCheckBox"
		Me.searchUpCheckBox.Size = New System.Drawing.Size(156, 18)
		Me.searchUpCheckBox.Style = DevComponents.DotNetBar.eDotNetBarStyle.Metro
		Me.searchUpCheckBox.TabIndex = 14
		Me.searchUpCheckBox.Text = "Search up"
		'
		'matchWholeWordCheckBox
		'
		Me.matchWholeWordCheckBox.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
		Me.matchWholeWordCheckBox.ImeMode = System.Windows.Forms.ImeMode.NoControl
		Me.matchWholeWordCheckBox.Location = New System.Drawing.Point(25, 222)
		Me.matchWholeWordCheckBox.Name = "matchWholeWordCheckBox"
		Me.matchWholeWordCheckBox.Size = New System.Drawing.Size(156, 15)
		Me.matchWholeWordCheckBox.Style = DevComponents.DotNetBar.eDotNetBarStyle.Metro
		Me.matchWholeWordCheckBox.TabIndex = 13
		Me.matchWholeWordCheckBox.Text = "Match whole word"
		'
		'matchCaseCheckBox
		'
		Me.matchCaseCheckBox.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
		Me.matchCaseCheckBox.ImeMode = System.Windows.Forms.ImeMode.NoControl
		Me.matchCaseCheckBox.Location = New System.Drawing.Point(25, 201)
		Me.matchCaseCheckBox.Name = "matchCaseCheckBox"
		Me.matchCaseCheckBox.Size = New System.Drawing.Size(156, 15)
		Me.matchCaseCheckBox.Style = DevComponents.DotNetBar.eDotNetBarStyle.Metro
		Me.matchCaseCheckBox.TabIndex = 12
		Me.matchCaseCheckBox.Text = "Match case"
		'
		'searchTypeDropDownList
		'
		Me.searchTypeDropDownList.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
		Me.searchTypeDropDownList.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.searchTypeDropDownList.Enabled = False
		Me.searchTypeDropDownList.FlatStyle = System.Windows.Forms.FlatStyle.Standard
		Me.searchTypeDropDownList.Location = New System.Drawing.Point(73, 274)
		Me.searchTypeDropDownList.Name = "searchTypeDropDownList"
		Me.searchTypeDropDownList.Size = New System.Drawing.Size(253, 21)
		Me.searchTypeDropDownList.Style = DevComponents.DotNetBar.eDotNetBarStyle.Metro
		Me.searchTypeDropDownList.TabIndex = 18
		'
		'searchTypeCheckBox
		'
		Me.searchTypeCheckBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.searchTypeCheckBox.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
		Me.searchTypeCheckBox.ImeMode = System.Windows.Forms.ImeMode.NoControl
		Me.searchTypeCheckBox.Location = New System.Drawing.Point(26, 273)
		Me.searchTypeCheckBox.Name = "searchTypeCheckBox"
		Me.searchTypeCheckBox.Size = New System.Drawing.Size(41, 22)
		Me.searchTypeCheckBox.Style = DevComponents.DotNetBar.eDotNetBarStyle.Metro
		Me.searchTypeCheckBox.TabIndex = 17
		Me.searchTypeCheckBox.Text = "Use"
		'
		'tabControl
		'
		Me.tabControl.BackColor = System.Drawing.Color.Transparent
		Me.tabControl.CanReorderTabs = False
		Me.tabControl.Controls.Add(Me.TabControlPanel3)
		Me.tabControl.Controls.Add(Me.TabControlPanel1)
		Me.tabControl.Controls.Add(Me.TabControlPanel2)
		Me.tabControl.Location = New System.Drawing.Point(12, 12)
		Me.tabControl.Name = "tabControl"
		Me.tabControl.SelectedTabFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
		Me.tabControl.SelectedTabIndex = 0
		Me.tabControl.Size = New System.Drawing.Size(521, 183)
		Me.tabControl.Style = DevComponents.DotNetBar.eTabStripStyle.Office2007Document
		Me.tabControl.TabIndex = 4
		Me.tabControl.TabLayoutType = DevComponents.DotNetBar.eTabLayoutType.FixedWithNavigationBox
		Me.tabControl.Tabs.Add(Me.tabFind)
		Me.tabControl.Tabs.Add(Me.tabReplace)
		Me.tabControl.Tabs.Add(Me.tabFindInFiles)
		Me.tabControl.Text = "TabControl1"
		'
		'TabControlPanel3
		'
		Me.TabControlPanel3.Controls.Add(Me.LabelXFilename)
		Me.TabControlPanel3.Controls.Add(Me.txtStartPath)
		Me.TabControlPanel3.Controls.Add(Me.cbFind3)
		Me.TabControlPanel3.Controls.Add(Me.Label2)
		Me.TabControlPanel3.Controls.Add(Me.cbFilters)
		Me.TabControlPanel3.Controls.Add(Me.Label5)
		Me.TabControlPanel3.Controls.Add(Me.chkInAllSubfolders)
		Me.TabControlPanel3.Controls.Add(Me.cmdBrowse)
		Me.TabControlPanel3.Controls.Add(Me.Label3)
		Me.TabControlPanel3.Controls.Add(Me.findInsertButton3)
		Me.TabControlPanel3.Controls.Add(Me.cmdFindAll)
		Me.TabControlPanel3.Dock = System.Windows.Forms.DockStyle.Fill
		Me.TabControlPanel3.Location = New System.Drawing.Point(0, 22)
		Me.TabControlPanel3.Name = "TabControlPanel3"
		Me.TabControlPanel3.Padding = New System.Windows.Forms.Padding(1)
		Me.TabControlPanel3.Size = New System.Drawing.Size(521, 161)
		Me.TabControlPanel3.Style.BackColor1.Color = System.Drawing.Color.FromArgb(CType(CType(253, Byte), Integer), CType(CType(253, Byte), Integer), CType(CType(254, Byte), Integer))
		Me.TabControlPanel3.Style.BackColor2.Color = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(188, Byte), Integer), CType(CType(227, Byte), Integer))
		Me.TabControlPanel3.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
		Me.TabControlPanel3.Style.BorderColor.Color = System.Drawing.Color.FromArgb(CType(CType(146, Byte), Integer), CType(CType(165, Byte), Integer), CType(CType(199, Byte), Integer))
		Me.TabControlPanel3.Style.BorderSide = CType(((DevComponents.DotNetBar.eBorderSide.Left Or DevComponents.DotNetBar.eBorderSide.Right) _
            Or DevComponents.DotNetBar.eBorderSide.Bottom), DevComponents.DotNetBar.eBorderSide)
		Me.TabControlPanel3.Style.GradientAngle = 90
		Me.TabControlPanel3.TabIndex = 3
		Me.TabControlPanel3.TabItem = Me.tabFindInFiles
		'
		'LabelXFilename
		'
		Me.LabelXFilename.BackColor = System.Drawing.Color.Transparent
		Me.LabelXFilename.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
		Me.LabelXFilename.Dock = System.Windows.Forms.DockStyle.Bottom
		Me.LabelXFilename.Location = New System.Drawing.Point(1, 137)
		Me.LabelXFilename.Name = "LabelXFilename"
		Me.LabelXFilename.Size = New System.Drawing.Size(519, 23)
		Me.LabelXFilename.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
		Me.LabelXFilename.TabIndex = 61
		'
		'tabFindInFiles
		'
		Me.tabFindInFiles.AttachedControl = Me.TabControlPanel3
		Me.tabFindInFiles.Name = "tabFindInFiles"
		Me.tabFindInFiles.Text = "Find in Files"
		'
		'TabControlPanel1
		'
		Me.TabControlPanel1.Controls.Add(Me.findInsertButton1)
		Me.TabControlPanel1.Controls.Add(Me.cbFind1)
		Me.TabControlPanel1.Controls.Add(Me.Label4)
		Me.TabControlPanel1.Controls.Add(Me.findButton1)
		Me.TabControlPanel1.Controls.Add(Me.cmdFindInCurrentDoc)
		Me.TabControlPanel1.Controls.Add(Me.cmdFindInAllOpenedDocs)
		Me.TabControlPanel1.Dock = System.Windows.Forms.DockStyle.Fill
		Me.TabControlPanel1.Location = New System.Drawing.Point(0, 22)
		Me.TabControlPanel1.Name = "TabControlPanel1"
		Me.TabControlPanel1.Padding = New System.Windows.Forms.Padding(1)
		Me.TabControlPanel1.Size = New System.Drawing.Size(521, 161)
		Me.TabControlPanel1.Style.BackColor1.Color = System.Drawing.Color.FromArgb(CType(CType(253, Byte), Integer), CType(CType(253, Byte), Integer), CType(CType(254, Byte), Integer))
		Me.TabControlPanel1.Style.BackColor2.Color = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(188, Byte), Integer), CType(CType(227, Byte), Integer))
		Me.TabControlPanel1.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
		Me.TabControlPanel1.Style.BorderColor.Color = System.Drawing.Color.FromArgb(CType(CType(146, Byte), Integer), CType(CType(165, Byte), Integer), CType(CType(199, Byte), Integer))
		Me.TabControlPanel1.Style.BorderSide = CType(((DevComponents.DotNetBar.eBorderSide.Left Or DevComponents.DotNetBar.eBorderSide.Right) _
            Or DevComponents.DotNetBar.eBorderSide.Bottom), DevComponents.DotNetBar.eBorderSide)
		Me.TabControlPanel1.Style.GradientAngle = 90
		Me.TabControlPanel1.TabIndex = 1
		Me.TabControlPanel1.TabItem = Me.tabFind
		'
		'tabFind
		'
		Me.tabFind.AttachedControl = Me.TabControlPanel1
		Me.tabFind.Name = "tabFind"
		Me.tabFind.Text = "Find"
		'
		'TabControlPanel2
		'
		Me.TabControlPanel2.Controls.Add(Me.findInsertButton2)
		Me.TabControlPanel2.Controls.Add(Me.cbFind2)
		Me.TabControlPanel2.Controls.Add(Me.replaceWithLabel)
		Me.TabControlPanel2.Controls.Add(Me.findButton2)
		Me.TabControlPanel2.Controls.Add(Me.findWhatLabel)
		Me.TabControlPanel2.Controls.Add(Me.replaceButton)
		Me.TabControlPanel2.Controls.Add(Me.cbReplace1)
		Me.TabControlPanel2.Controls.Add(Me.cmdReplaceAll)
		Me.TabControlPanel2.Controls.Add(Me.cmdReplaceInAllOpenDocs)
		Me.TabControlPanel2.Dock = System.Windows.Forms.DockStyle.Fill
		Me.TabControlPanel2.Location = New System.Drawing.Point(0, 22)
		Me.TabControlPanel2.Name = "TabControlPanel2"
		Me.TabControlPanel2.Padding = New System.Windows.Forms.Padding(1)
		Me.TabControlPanel2.Size = New System.Drawing.Size(521, 161)
		Me.TabControlPanel2.Style.BackColor1.Color = System.Drawing.Color.FromArgb(CType(CType(253, Byte), Integer), CType(CType(253, Byte), Integer), CType(CType(254, Byte), Integer))
		Me.TabControlPanel2.Style.BackColor2.Color = System.Drawing.Color.FromArgb(CType(CType(157, Byte), Integer), CType(CType(188, Byte), Integer), CType(CType(227, Byte), Integer))
		Me.TabControlPanel2.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
		Me.TabControlPanel2.Style.BorderColor.Color = System.Drawing.Color.FromArgb(CType(CType(146, Byte), Integer), CType(CType(165, Byte), Integer), CType(CType(199, Byte), Integer))
		Me.TabControlPanel2.Style.BorderSide = CType(((DevComponents.DotNetBar.eBorderSide.Left Or DevComponents.DotNetBar.eBorderSide.Right) _
            Or DevComponents.DotNetBar.eBorderSide.Bottom), DevComponents.DotNetBar.eBorderSide)
		Me.TabControlPanel2.Style.GradientAngle = 90
		Me.TabControlPanel2.TabIndex = 2
		Me.TabControlPanel2.TabItem = Me.tabReplace
		'
		'tabReplace
		'
		Me.tabReplace.AttachedControl = Me.TabControlPanel2
		Me.tabReplace.Name = "tabReplace"
		Me.tabReplace.Text = "Replace"
		'
		'FindReplaceForm2
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.CancelButton = Me.cmdClose
		Me.ClientSize = New System.Drawing.Size(545, 307)
		Me.Controls.Add(Me.tabControl)
		Me.Controls.Add(Me.matchCaseCheckBox)
		Me.Controls.Add(Me.searchTypeCheckBox)
		Me.Controls.Add(Me.searchTypeDropDownList)
		Me.Controls.Add(Me.matchWholeWordCheckBox)
		Me.Controls.Add(Me.searchUpCheckBox)
		Me.Controls.Add(Me.searchHiddenTextCheckBox)
		Me.Controls.Add(Me.searchInSelectionCheckBox)
		Me.Controls.Add(Me.cmdClose)
		Me.DoubleBuffered = True
		Me.EnableGlass = False
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
		Me.KeyPreview = True
		Me.MinimizeBox = False
		Me.Name = "FindReplaceForm2"
		Me.ShowIcon = False
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "Find and Replace"
		CType(Me.tabControl, System.ComponentModel.ISupportInitialize).EndInit()
		Me.tabControl.ResumeLayout(False)
		Me.TabControlPanel3.ResumeLayout(False)
		Me.TabControlPanel3.PerformLayout()
		Me.TabControlPanel1.ResumeLayout(False)
		Me.TabControlPanel1.PerformLayout()
		Me.TabControlPanel2.ResumeLayout(False)
		Me.TabControlPanel2.PerformLayout()
		Me.ResumeLayout(False)

	End Sub
	Private WithEvents findInsertButton2 As DevComponents.DotNetBar.ButtonX
	Private WithEvents replaceWithLabel As DevComponents.DotNetBar.LabelX
	Private WithEvents findWhatLabel As DevComponents.DotNetBar.LabelX
	Private WithEvents cbReplace1 As DevComponents.DotNetBar.Controls.ComboBoxEx
	Private WithEvents cmdReplaceInAllOpenDocs As DevComponents.DotNetBar.ButtonX
	Private WithEvents cmdReplaceAll As DevComponents.DotNetBar.ButtonX
	Private WithEvents replaceButton As DevComponents.DotNetBar.ButtonX
	Private WithEvents findButton2 As DevComponents.DotNetBar.ButtonX
	Friend WithEvents cbFind2 As DevComponents.DotNetBar.Controls.ComboBoxEx
	Private WithEvents findInsertButton3 As DevComponents.DotNetBar.ButtonX
	Private WithEvents searchHiddenTextCheckBox As DevComponents.DotNetBar.Controls.CheckBoxX
	Friend WithEvents searchInSelectionCheckBox As DevComponents.DotNetBar.Controls.CheckBoxX
	Private WithEvents Label2 As DevComponents.DotNetBar.LabelX
	Private WithEvents cmdClose As DevComponents.DotNetBar.ButtonX
	Private WithEvents searchUpCheckBox As DevComponents.DotNetBar.Controls.CheckBoxX
	Private WithEvents matchWholeWordCheckBox As DevComponents.DotNetBar.Controls.CheckBoxX
	Private WithEvents matchCaseCheckBox As DevComponents.DotNetBar.Controls.CheckBoxX
	Private WithEvents searchTypeDropDownList As DevComponents.DotNetBar.Controls.ComboBoxEx
	Private WithEvents searchTypeCheckBox As DevComponents.DotNetBar.Controls.CheckBoxX
	Private WithEvents cmdFindAll As DevComponents.DotNetBar.ButtonX
	Friend WithEvents cbFind3 As DevComponents.DotNetBar.Controls.ComboBoxEx
	Private WithEvents findInsertButton1 As DevComponents.DotNetBar.ButtonX
	Private WithEvents Label4 As DevComponents.DotNetBar.LabelX
	Private WithEvents cmdFindInCurrentDoc As DevComponents.DotNetBar.ButtonX
	Private WithEvents cmdFindInAllOpenedDocs As DevComponents.DotNetBar.ButtonX
	Private WithEvents findButton1 As DevComponents.DotNetBar.ButtonX
	Friend WithEvents cbFind1 As DevComponents.DotNetBar.Controls.ComboBoxEx
	Private WithEvents chkInAllSubfolders As DevComponents.DotNetBar.Controls.CheckBoxX
	Private WithEvents cmdBrowse As DevComponents.DotNetBar.ButtonX
	Private WithEvents Label5 As DevComponents.DotNetBar.LabelX
	Private WithEvents Label3 As DevComponents.DotNetBar.LabelX
	Private WithEvents cbFilters As DevComponents.DotNetBar.Controls.ComboBoxEx
	Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
	Friend WithEvents txtStartPath As DevComponents.DotNetBar.Controls.ComboBoxEx
	Friend WithEvents tabControl As DevComponents.DotNetBar.TabControl
	Friend WithEvents TabControlPanel1 As DevComponents.DotNetBar.TabControlPanel
	Friend WithEvents tabFind As DevComponents.DotNetBar.TabItem
	Friend WithEvents TabControlPanel2 As DevComponents.DotNetBar.TabControlPanel
	Friend WithEvents tabReplace As DevComponents.DotNetBar.TabItem
	Friend WithEvents TabControlPanel3 As DevComponents.DotNetBar.TabControlPanel
	Friend WithEvents tabFindInFiles As DevComponents.DotNetBar.TabItem
	Friend WithEvents ComboItem4 As DevComponents.Editors.ComboItem
	Friend WithEvents ComboItem3 As DevComponents.Editors.ComboItem
	Friend WithEvents ComboItem1 As DevComponents.Editors.ComboItem
	Friend WithEvents ComboItem5 As DevComponents.Editors.ComboItem
	Friend WithEvents ComboItem2 As DevComponents.Editors.ComboItem
	Friend WithEvents LabelXFilename As DevComponents.DotNetBar.LabelX

End Class
End Namespace
