Imports PSP.Infrastructure.SmartAssemblies
Imports System.Management.Automation

Imports ActiproSoftware.SyntaxEditor
Imports Microsoft.VisualBasic.FileIO
Imports PSP.Components.EditorVBS
Imports PSP.Components.EditorSqlSMO
Imports System.Reflection
Imports PSP.Components.EditorVBS.cVBScriptParse
Imports PSP.Components.EditorSnapin

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
<DoNotObfuscate()> Partial Friend Class VBSEditorControl
    Inherits PSP.UserControlEditorBase

#Region " declaration "
    ''' <summary>
    ''' Friend rather than Private, so code elsewhere in the assembly can read and set it.
    ''' </summary>
    Friend _stepover As Integer
    Friend _hasInit As Boolean
    Private _statustext As String
    Private _statuscolor As Integer
    Private _dragdropfilename As String
    Private _autostep As Boolean
    Private _memberlist As IntelliPromptMemberList
    Private _errmsg As String
    Private _quoteText As String
    Private _bar1v As Boolean
    Private _bar2v As Boolean
    ''' <summary>
    ''' Created with the instance. The default string comparer is case-sensitive, so "Main" and
    ''' "main" are separate keys, and Add with a key already present throws.
    ''' </summary>
    Private _funclist As New Dictionary(Of String, Positioner)
    Private _htr As SyntaxEditorHitTestResult
    Private _toCursor As Integer
    ''' <summary>
    ''' Not created here, so it stays Nothing until some other code assigns it.
    ''' </summary>
    Private _includecurrent As SortedList
    ''' <summary>
    ''' Created with the instance, while _DataBaseQuickTipWork below is not and stays Nothing until
    ''' assigned.
    ''' </summary>
    Private _DataBaseQuickTip As New DataSet
    Private _DataBaseQuickTipWork As DataSet
    ''' <summary>
    ''' Created with the instance, unlike _includecurrent.
    ''' </summary>
    Private _nodeStatus As New SortedList
    Private _oldlist As String = ""
#End Region

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes sure the base class still disposes even if disposing the
        ' component list throws.
        Try
            ' The component list is disposed only on an explicit Dispose call, never when
            ' disposing is False.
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
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(VBSEditorControl))
        Me.Execution = New DevComponents.DotNetBar.RibbonBarMergeContainer()
        Me.RibbonBar8 = New DevComponents.DotNetBar.RibbonBar()
        Me.ButtonArgumentsNew = New DevComponents.DotNetBar.ButtonItem()
        Me.ItemContainer14 = New DevComponents.DotNetBar.ItemContainer()
        Me.ButtonArgumentsEdit = New DevComponents.DotNetBar.ButtonItem()
        Me.ButtonArgumentsDelete = New DevComponents.DotNetBar.ButtonItem()
        Me.RibbonBar3 = New DevComponents.DotNetBar.RibbonBar()
        Me.ButtonItem3 = New DevComponents.DotNetBar.ButtonItem()
        Me.ButtonItem6 = New DevComponents.DotNetBar.ButtonItem()
        Me.ItemContainer22 = New DevComponents.DotNetBar.ItemContainer()
        Me.ButtonItem14 = New DevComponents.DotNetBar.ButtonItem()
        Me.ButtonItem20 = New DevComponents.DotNetBar.ButtonItem()
        Me.RibbonBar10 = New DevComponents.DotNetBar.RibbonBar()
        Me.ItemContainer8 = New DevComponents.DotNetBar.ItemContainer()
        Me.ItemContainer6 = New DevComponents.DotNetBar.ItemContainer()
        Me.ItemContainer7 = New DevComponents.DotNetBar.ItemContainer()
        Me.ButtonItem8 = New DevComponents.DotNetBar.ButtonItem()
        Me.SliderItem2 = New DevComponents.DotNetBar.SliderItem()
        Me.ButtonItem24 = New DevComponents.DotNetBar.ButtonItem()
        Me.ButtonItem28 = New DevComponents.DotNetBar.ButtonItem()
        Me.ComboBoxEx1 = New DevComponents.DotNetBar.Controls.ComboBoxEx()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.PanelExitInput.SuspendLayout()
        Me.Execution.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'SyntaxEditorMain
        '
        Me.SyntaxEditorMain.DefaultContextMenuEnabled = False
        resources.ApplyResources(Me.SyntaxEditorMain, "SyntaxEditorMain")
        Me.SyntaxEditorMain.IntelliPrompt.DropShadowEnabled = True
        Me.SyntaxEditorMain.IntelliPrompt.ParameterInfo.HideOnParentFormDeactivate = True
        Me.SyntaxEditorMain.LineNumberMarginFont = New System.Drawing.Font("Microsoft Sans Serif", 6.0!)
        Me.SyntaxEditorMain.LineNumberMarginVisible = False
        Me.SyntaxEditorMain.WhitespaceTabsVisible = True
        Me.SyntaxEditorMain.WordWrapGlyphVisible = True
        '
        'ImageListMemberList
        '
        Me.ImageListMemberList.ImageStream = CType(resources.GetObject("ImageListMemberList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageListMemberList.Images.SetKeyName(0, "script")
        Me.ImageListMemberList.Images.SetKeyName(1, "default")
        Me.ImageListMemberList.Images.SetKeyName(2, "warn")
        Me.ImageListMemberList.Images.SetKeyName(3, "edit")
        Me.ImageListMemberList.Images.SetKeyName(4, "snippetfile")
        Me.ImageListMemberList.Images.SetKeyName(5, "warning")
        Me.ImageListMemberList.Images.SetKeyName(6, "error")
        '
        'PanelExitInput
        '
        resources.ApplyResources(Me.PanelExitInput, "PanelExitInput")
        '
        'Execution
        '
        Me.Execution.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Metro
        Me.Execution.Controls.Add(Me.RibbonBar8)
        Me.Execution.Controls.Add(Me.RibbonBar3)
        resources.ApplyResources(Me.Execution, "Execution")
        Me.Execution.Name = "Execution"
        '
        '
        '
        Me.Execution.Style.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        '
        '
        Me.Execution.StyleMouseDown.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        '
        '
        Me.Execution.StyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'RibbonBar8
        '
        Me.RibbonBar8.AutoOverflowEnabled = True
        '
        '
        '
        Me.RibbonBar8.BackgroundMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.RibbonBar8.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.RibbonBar8.ContainerControlProcessDialogKey = True
        Me.RibbonBar8.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ButtonArgumentsNew, Me.ItemContainer14})
        Me.RibbonBar8.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        resources.ApplyResources(Me.RibbonBar8, "RibbonBar8")
        Me.RibbonBar8.Name = "RibbonBar8"
        Me.RibbonBar8.ResizeOrderIndex = 3
        Me.RibbonBar8.Style = DevComponents.DotNetBar.eDotNetBarStyle.Metro
        '
        '
        '
        Me.RibbonBar8.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        '
        '
        Me.RibbonBar8.TitleStyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'ButtonArgumentsNew
        '
        Me.ButtonArgumentsNew.CanCustomize = False
        Me.ButtonArgumentsNew.Image = My.Resources.Resources.script_input
        Me.ButtonArgumentsNew.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.ButtonArgumentsNew.KeyTips = "AN"
        Me.ButtonArgumentsNew.Name = "ButtonArgumentsNew"
        resources.ApplyResources(Me.ButtonArgumentsNew, "ButtonArgumentsNew")
        '
        'ItemContainer14
        '
        '
        '
        '
        Me.ItemContainer14.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ItemContainer14.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.ItemContainer14.Name = "ItemContainer14"
        Me.ItemContainer14.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ButtonArgumentsEdit, Me.ButtonArgumentsDelete})
        '
        '
        '
        Me.ItemContainer14.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ItemContainer14.VerticalItemAlignment = DevComponents.DotNetBar.eVerticalItemsAlignment.Middle
        '
        'ButtonArgumentsEdit
        '
        Me.ButtonArgumentsEdit.CanCustomize = False
        Me.ButtonArgumentsEdit.Enabled = False
        Me.ButtonArgumentsEdit.Image = My.Resources.Resources.quickedit
        Me.ButtonArgumentsEdit.KeyTips = "AE"
        Me.ButtonArgumentsEdit.Name = "ButtonArgumentsEdit"
        resources.ApplyResources(Me.ButtonArgumentsEdit, "ButtonArgumentsEdit")
        '
        'ButtonArgumentsDelete
        '
        Me.ButtonArgumentsDelete.CanCustomize = False
        Me.ButtonArgumentsDelete.Enabled = False
        Me.ButtonArgumentsDelete.Image = My.Resources.Resources.delete
        Me.ButtonArgumentsDelete.KeyTips = "AD"
        Me.ButtonArgumentsDelete.Name = "ButtonArgumentsDelete"
        resources.ApplyResources(Me.ButtonArgumentsDelete, "ButtonArgumentsDelete")
        '
        'RibbonBar3
        '
        Me.RibbonBar3.AutoOverflowEnabled = False
        '
        '
        '
        Me.RibbonBar3.BackgroundMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.RibbonBar3.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.RibbonBar3.ContainerControlProcessDialogKey = True
        Me.RibbonBar3.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ButtonItem3, Me.ButtonItem6, Me.ItemContainer22})
        Me.RibbonBar3.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        resources.ApplyResources(Me.RibbonBar3, "RibbonBar3")
        Me.RibbonBar3.Name = "RibbonBar3"
        Me.RibbonBar3.Style = DevComponents.DotNetBar.eDotNetBarStyle.Metro
        '
        '
        '
        Me.RibbonBar3.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        '
        '
        Me.RibbonBar3.TitleStyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'ButtonItem3
        '
        Me.ButtonItem3.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.ButtonItem3.CanCustomize = False
        Me.ButtonItem3.Image = My.Resources.Resources.media_play_32
        Me.ButtonItem3.ImageFixedSize = New System.Drawing.Size(32, 32)
        Me.ButtonItem3.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.ButtonItem3.KeyTips = "R"
        Me.ButtonItem3.Name = "ButtonItem3"
        Me.ButtonItem3.Shortcuts.Add(DevComponents.DotNetBar.eShortcut.F5)
        resources.ApplyResources(Me.ButtonItem3, "ButtonItem3")
        '
        'ButtonItem6
        '
        Me.ButtonItem6.CanCustomize = False
        Me.ButtonItem6.Enabled = False
        Me.ButtonItem6.Image = My.Resources.Resources.media_stop_32
        Me.ButtonItem6.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.ButtonItem6.KeyTips = "C"
        Me.ButtonItem6.Name = "ButtonItem6"
        Me.ButtonItem6.Shortcuts.Add(DevComponents.DotNetBar.eShortcut.F10)
        resources.ApplyResources(Me.ButtonItem6, "ButtonItem6")
        '
        'ItemContainer22
        '
        '
        '
        '
        Me.ItemContainer22.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ItemContainer22.BeginGroup = True
        Me.ItemContainer22.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.ItemContainer22.Name = "ItemContainer22"
        Me.ItemContainer22.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ButtonItem14, Me.ButtonItem20})
        '
        '
        '
        Me.ItemContainer22.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'ButtonItem14
        '
        Me.ButtonItem14.CanCustomize = False
        Me.ButtonItem14.Image = My.Resources.Resources.comment1
        Me.ButtonItem14.KeyTips = "C"
        Me.ButtonItem14.Name = "ButtonItem14"
        resources.ApplyResources(Me.ButtonItem14, "ButtonItem14")
        '
        'ButtonItem20
        '
        Me.ButtonItem20.CanCustomize = False
        Me.ButtonItem20.Image = My.Resources.Resources.comment2
        Me.ButtonItem20.KeyTips = "D"
        Me.ButtonItem20.Name = "ButtonItem20"
        resources.ApplyResources(Me.ButtonItem20, "ButtonItem20")
        '
        'RibbonBar10
        '
        Me.RibbonBar10.AutoOverflowEnabled = True
        '
        '
        '
        Me.RibbonBar10.BackgroundMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.RibbonBar10.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.RibbonBar10.ContainerControlProcessDialogKey = True
        Me.RibbonBar10.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ItemContainer8, Me.ButtonItem24})
        Me.RibbonBar10.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        resources.ApplyResources(Me.RibbonBar10, "RibbonBar10")
        Me.RibbonBar10.Name = "RibbonBar10"
        Me.RibbonBar10.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2007
        '
        '
        '
        Me.RibbonBar10.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        '
        '
        Me.RibbonBar10.TitleStyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'ItemContainer8
        '
        '
        '
        '
        Me.ItemContainer8.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ItemContainer8.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.ItemContainer8.Name = "ItemContainer8"
        Me.ItemContainer8.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ItemContainer6})
        '
        '
        '
        Me.ItemContainer8.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'ItemContainer6
        '
        '
        '
        '
        Me.ItemContainer6.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ItemContainer6.Name = "ItemContainer6"
        Me.ItemContainer6.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ItemContainer7, Me.SliderItem2})
        '
        '
        '
        Me.ItemContainer6.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'ItemContainer7
        '
        '
        '
        '
        Me.ItemContainer7.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ItemContainer7.Name = "ItemContainer7"
        Me.ItemContainer7.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ButtonItem8})
        '
        '
        '
        Me.ItemContainer7.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'ButtonItem8
        '
        Me.ButtonItem8.Checked = True
        Me.ButtonItem8.Name = "ButtonItem8"
        resources.ApplyResources(Me.ButtonItem8, "ButtonItem8")
        '
        'SliderItem2
        '
        Me.SliderItem2.LabelVisible = False
        Me.SliderItem2.Maximum = 1000
        Me.SliderItem2.Name = "SliderItem2"
        Me.SliderItem2.Value = 500
        '
        'ButtonItem24
        '
        Me.ButtonItem24.Image = CType(resources.GetObject("ButtonItem24.Image"), System.Drawing.Image)
        Me.ButtonItem24.Name = "ButtonItem24"
        Me.ButtonItem24.Shortcuts.Add(DevComponents.DotNetBar.eShortcut.F9)
        resources.ApplyResources(Me.ButtonItem24, "ButtonItem24")
        '
        'ButtonItem28
        '
        Me.ButtonItem28.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.ButtonItem28.Enabled = False
        Me.ButtonItem28.Image = CType(resources.GetObject("ButtonItem28.Image"), System.Drawing.Image)
        Me.ButtonItem28.Name = "ButtonItem28"
        resources.ApplyResources(Me.ButtonItem28, "ButtonItem28")
        '
        'ComboBoxEx1
        '
        Me.ComboBoxEx1.DisplayMember = "Text"
        resources.ApplyResources(Me.ComboBoxEx1, "ComboBoxEx1")
        Me.ComboBoxEx1.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.ComboBoxEx1.FormattingEnabled = True
        Me.ComboBoxEx1.Name = "ComboBoxEx1"
        Me.ComboBoxEx1.Style = DevComponents.DotNetBar.eDotNetBarStyle.VS2005
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.White
        Me.Panel1.Controls.Add(Me.ComboBoxEx1)
        resources.ApplyResources(Me.Panel1, "Panel1")
        Me.Panel1.Name = "Panel1"
        '
        'VBSEditorControl
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.Execution)
        Me.Controls.Add(Me.Panel1)
        Me.Name = "VBSEditorControl"
        Me.Controls.SetChildIndex(Me.PanelExitInput, 0)
        Me.Controls.SetChildIndex(Me.SyntaxEditorMain, 0)
        Me.Controls.SetChildIndex(Me.Panel1, 0)
        Me.Controls.SetChildIndex(Me.Execution, 0)
        Me.PanelExitInput.ResumeLayout(False)
        Me.PanelExitInput.PerformLayout()
        Me.Execution.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    ''' <summary>
    ''' Holds RibbonBar8 and RibbonBar3. WithEvents lets the other part of this class attach
    ''' handlers with Handles clauses.
    ''' </summary>
    Friend WithEvents Execution As DevComponents.DotNetBar.RibbonBarMergeContainer
    ''' <summary>
    ''' Uses the Office2007 style, while RibbonBar8 and RibbonBar3 use Metro. It holds
    ''' ItemContainer8 and ButtonItem24.
    ''' </summary>
    Friend WithEvents RibbonBar10 As DevComponents.DotNetBar.RibbonBar
    Friend WithEvents ItemContainer8 As DevComponents.DotNetBar.ItemContainer
    ''' <summary>
    ''' Nests ItemContainer7, which holds ButtonItem8, and SliderItem2 inside ItemContainer8.
    ''' </summary>
    Friend WithEvents ItemContainer6 As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents ItemContainer7 As DevComponents.DotNetBar.ItemContainer
    ''' <summary>
    ''' Starts checked.
    ''' </summary>
    Friend WithEvents ButtonItem8 As DevComponents.DotNetBar.ButtonItem
    ''' <summary>
    ''' The slider's Maximum is 1000 and it starts at 500.
    ''' </summary>
    Friend WithEvents SliderItem2 As DevComponents.DotNetBar.SliderItem
    ''' <summary>
    ''' Bound to F9, with its image read from the resource file.
    ''' </summary>
    Friend WithEvents ButtonItem24 As DevComponents.DotNetBar.ButtonItem
    ''' <summary>
    ''' Auto-overflow is off for this bar, unlike RibbonBar8 and RibbonBar10.
    ''' </summary>
    Friend WithEvents RibbonBar3 As DevComponents.DotNetBar.RibbonBar
    ''' <summary>
    ''' Run is bound to F5. The stop button, ButtonItem6, is bound to F10 and starts disabled.
    ''' </summary>
    Friend WithEvents ButtonItem3 As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ButtonItem6 As DevComponents.DotNetBar.ButtonItem
    ''' <summary>
    ''' Starts disabled and shows both image and text.
    ''' </summary>
    Friend WithEvents ButtonItem28 As DevComponents.DotNetBar.ButtonItem
    ''' <summary>
    ''' Owner-drawn with fixed item height, and shows each item's Text member.
    ''' </summary>
    Friend WithEvents ComboBoxEx1 As DevComponents.DotNetBar.Controls.ComboBoxEx
    ''' <summary>
    ''' White panel that hosts ComboBoxEx1. Execution is moved to child index 0 after Panel1, so
    ''' Execution ends up in front of it in the z-order.
    ''' </summary>
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    ''' <summary>
    ''' Starts a new group in RibbonBar3 and stacks ButtonItem14 and ButtonItem20 vertically.
    ''' </summary>
    Friend WithEvents ItemContainer22 As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents ButtonItem14 As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ButtonItem20 As DevComponents.DotNetBar.ButtonItem
    ''' <summary>
    ''' Auto-overflow is on, and its ResizeOrderIndex is 3.
    ''' </summary>
    Friend WithEvents RibbonBar8 As DevComponents.DotNetBar.RibbonBar
    Friend WithEvents ButtonArgumentsNew As DevComponents.DotNetBar.ButtonItem
    ''' <summary>
    ''' Stacks the edit and delete buttons vertically, centered in the middle.
    ''' </summary>
    Friend WithEvents ItemContainer14 As DevComponents.DotNetBar.ItemContainer
    ''' <summary>
    ''' Edit and delete start disabled, so at load only the new-argument button can be used.
    ''' </summary>
    Friend WithEvents ButtonArgumentsEdit As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ButtonArgumentsDelete As DevComponents.DotNetBar.ButtonItem

End Class
