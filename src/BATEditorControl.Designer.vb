<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BATEditorControl
    Inherits PSP.UserControlEditorBase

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
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(BATEditorControl))
        Me.Execution = New DevComponents.DotNetBar.RibbonBarMergeContainer()
        Me.RibbonBar8 = New DevComponents.DotNetBar.RibbonBar()
        Me.ButtonArgumentsNew = New DevComponents.DotNetBar.ButtonItem()
        Me.ItemContainer14 = New DevComponents.DotNetBar.ItemContainer()
        Me.ButtonArgumentsEdit = New DevComponents.DotNetBar.ButtonItem()
        Me.ButtonArgumentsDelete = New DevComponents.DotNetBar.ButtonItem()
        Me.RibbonBar3 = New DevComponents.DotNetBar.RibbonBar()
        Me.ButtonItemRun = New DevComponents.DotNetBar.ButtonItem()
        Me.ButtonItemCancelExecution = New DevComponents.DotNetBar.ButtonItem()
        Me.ItemContainer22 = New DevComponents.DotNetBar.ItemContainer()
        Me.ButtonItemAddComment = New DevComponents.DotNetBar.ButtonItem()
        Me.ButtonItemRemoveComment = New DevComponents.DotNetBar.ButtonItem()
        Me.RibbonBar10 = New DevComponents.DotNetBar.RibbonBar()
        Me.ItemContainer8 = New DevComponents.DotNetBar.ItemContainer()
        Me.ItemContainer6 = New DevComponents.DotNetBar.ItemContainer()
        Me.ItemContainer7 = New DevComponents.DotNetBar.ItemContainer()
        Me.ButtonItem8 = New DevComponents.DotNetBar.ButtonItem()
        Me.SliderItem2 = New DevComponents.DotNetBar.SliderItem()
        Me.ButtonItem24 = New DevComponents.DotNetBar.ButtonItem()
        Me.ButtonItem28 = New DevComponents.DotNetBar.ButtonItem()
        Me.PanelExitInput.SuspendLayout()
        Me.Execution.SuspendLayout()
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
        Me.Execution.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.Execution.Controls.Add(Me.RibbonBar8)
        Me.Execution.Controls.Add(Me.RibbonBar3)
        resources.ApplyResources(Me.Execution, "Execution")
        Me.Execution.Name = "Execution"
        Me.Execution.Style.Class = My.Resources.Messages.txtTrial1
        Me.Execution.Style.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.Execution.StyleMouseDown.Class = My.Resources.Messages.txtTrial1
        Me.Execution.StyleMouseDown.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.Execution.StyleMouseOver.Class = My.Resources.Messages.txtTrial1
        Me.Execution.StyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'RibbonBar8
        '
        Me.RibbonBar8.AutoOverflowEnabled = True
        Me.RibbonBar8.BackgroundMouseOverStyle.Class = My.Resources.Messages.txtTrial1
        Me.RibbonBar8.BackgroundMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.RibbonBar8.BackgroundStyle.Class = My.Resources.Messages.txtTrial1
        Me.RibbonBar8.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.RibbonBar8.ContainerControlProcessDialogKey = True
        Me.RibbonBar8.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ButtonArgumentsNew, Me.ItemContainer14})
        Me.RibbonBar8.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        resources.ApplyResources(Me.RibbonBar8, "RibbonBar8")
        Me.RibbonBar8.Name = "RibbonBar8"
        Me.RibbonBar8.ResizeOrderIndex = 3
        Me.RibbonBar8.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.RibbonBar8.TitleStyle.Class = My.Resources.Messages.txtTrial1
        Me.RibbonBar8.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.RibbonBar8.TitleStyleMouseOver.Class = My.Resources.Messages.txtTrial1
        Me.RibbonBar8.TitleStyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'ButtonArgumentsNew
        '
        Me.ButtonArgumentsNew.CanCustomize = False
        Me.ButtonArgumentsNew.Image = My.Resources.Resources.script_input
        Me.ButtonArgumentsNew.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.ButtonArgumentsNew.KeyTips = "N"
        Me.ButtonArgumentsNew.Name = "ButtonArgumentsNew"
        Me.SuperTooltip1.SetSuperTooltip(Me.ButtonArgumentsNew, New DevComponents.DotNetBar.SuperTooltipInfo(resources.GetString("ButtonArgumentsNew.SuperTooltip"), My.Resources.Messages.txtTrial1, resources.GetString("ButtonArgumentsNew.SuperTooltip1"), Nothing, Nothing, CType(resources.GetObject("ButtonArgumentsNew.SuperTooltip2"), DevComponents.DotNetBar.eTooltipColor), CType(resources.GetObject("ButtonArgumentsNew.SuperTooltip3"), Boolean), CType(resources.GetObject("ButtonArgumentsNew.SuperTooltip4"), Boolean), CType(resources.GetObject("ButtonArgumentsNew.SuperTooltip5"), System.Drawing.Size)))
        resources.ApplyResources(Me.ButtonArgumentsNew, "ButtonArgumentsNew")
        '
        'ItemContainer14
        '
        Me.ItemContainer14.BackgroundStyle.Class = My.Resources.Messages.txtTrial1
        Me.ItemContainer14.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ItemContainer14.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.ItemContainer14.Name = "ItemContainer14"
        Me.ItemContainer14.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ButtonArgumentsEdit, Me.ButtonArgumentsDelete})
        Me.ItemContainer14.VerticalItemAlignment = DevComponents.DotNetBar.eVerticalItemsAlignment.Middle
        '
        'ButtonArgumentsEdit
        '
        Me.ButtonArgumentsEdit.CanCustomize = False
        Me.ButtonArgumentsEdit.Enabled = False
        Me.ButtonArgumentsEdit.Image = My.Resources.Resources.quickedit
        Me.ButtonArgumentsEdit.KeyTips = "E"
        Me.ButtonArgumentsEdit.Name = "ButtonArgumentsEdit"
        Me.SuperTooltip1.SetSuperTooltip(Me.ButtonArgumentsEdit, New DevComponents.DotNetBar.SuperTooltipInfo(resources.GetString("ButtonArgumentsEdit.SuperTooltip"), My.Resources.Messages.txtTrial1, resources.GetString("ButtonArgumentsEdit.SuperTooltip1"), Nothing, Nothing, CType(resources.GetObject("ButtonArgumentsEdit.SuperTooltip2"), DevComponents.DotNetBar.eTooltipColor), CType(resources.GetObject("ButtonArgumentsEdit.SuperTooltip3"), Boolean), CType(resources.GetObject("ButtonArgumentsEdit.SuperTooltip4"), Boolean), CType(resources.GetObject("ButtonArgumentsEdit.SuperTooltip5"), System.Drawing.Size)))
        resources.ApplyResources(Me.ButtonArgumentsEdit, "ButtonArgumentsEdit")
        '
        'ButtonArgumentsDelete
        '
        Me.ButtonArgumentsDelete.CanCustomize = False
        Me.ButtonArgumentsDelete.Enabled = False
        Me.ButtonArgumentsDelete.Image = My.Resources.Resources.delete
        Me.ButtonArgumentsDelete.KeyTips = "D"
        Me.ButtonArgumentsDelete.Name = "ButtonArgumentsDelete"
        Me.SuperTooltip1.SetSuperTooltip(Me.ButtonArgumentsDelete, New DevComponents.DotNetBar.SuperTooltipInfo(resources.GetString("ButtonArgumentsDelete.SuperTooltip"), My.Resources.Messages.txtTrial1, resources.GetString("ButtonArgumentsDelete.SuperTooltip1"), Nothing, Nothing, CType(resources.GetObject("ButtonArgumentsDelete.SuperTooltip2"), DevComponents.DotNetBar.eTooltipColor), CType(resources.GetObject("ButtonArgumentsDelete.SuperTooltip3"), Boolean), CType(resources.GetObject("ButtonArgumentsDelete.SuperTooltip4"), Boolean), CType(resources.GetObject("ButtonArgumentsDelete.SuperTooltip5"), System.Drawing.Size)))
        resources.ApplyResources(Me.ButtonArgumentsDelete, "ButtonArgumentsDelete")
        '
        'RibbonBar3
        '
        Me.RibbonBar3.AutoOverflowEnabled = False
        Me.RibbonBar3.BackgroundMouseOverStyle.Class = My.Resources.Messages.txtTrial1
        Me.RibbonBar3.BackgroundMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.RibbonBar3.BackgroundStyle.Class = My.Resources.Messages.txtTrial1
        Me.RibbonBar3.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.RibbonBar3.ContainerControlProcessDialogKey = True
        Me.RibbonBar3.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ButtonItemRun, Me.ButtonItemCancelExecution, Me.ItemContainer22})
        Me.RibbonBar3.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        resources.ApplyResources(Me.RibbonBar3, "RibbonBar3")
        Me.RibbonBar3.Name = "RibbonBar3"
        Me.RibbonBar3.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.RibbonBar3.TitleStyle.Class = My.Resources.Messages.txtTrial1
        Me.RibbonBar3.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.RibbonBar3.TitleStyleMouseOver.Class = My.Resources.Messages.txtTrial1
        Me.RibbonBar3.TitleStyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'ButtonItemRun
        '
        Me.ButtonItemRun.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.ButtonItemRun.CanCustomize = False
        Me.ButtonItemRun.Image = My.Resources.Resources.media_play_32
        Me.ButtonItemRun.ImageFixedSize = New System.Drawing.Size(32, 32)
        Me.ButtonItemRun.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.ButtonItemRun.KeyTips = "R"
        Me.ButtonItemRun.Name = "ButtonItemRun"
        Me.ButtonItemRun.Shortcuts.Add(DevComponents.DotNetBar.eShortcut.F5)
        Me.SuperTooltip1.SetSuperTooltip(Me.ButtonItemRun, New DevComponents.DotNetBar.SuperTooltipInfo(resources.GetString("ButtonItemRun.SuperTooltip"), My.Resources.Messages.txtTrial1, resources.GetString("ButtonItemRun.SuperTooltip1"), Nothing, Nothing, CType(resources.GetObject("ButtonItemRun.SuperTooltip2"), DevComponents.DotNetBar.eTooltipColor), CType(resources.GetObject("ButtonItemRun.SuperTooltip3"), Boolean), CType(resources.GetObject("ButtonItemRun.SuperTooltip4"), Boolean), CType(resources.GetObject("ButtonItemRun.SuperTooltip5"), System.Drawing.Size)))
        resources.ApplyResources(Me.ButtonItemRun, "ButtonItemRun")
        '
        'ButtonItemCancelExecution
        '
        Me.ButtonItemCancelExecution.CanCustomize = False
        Me.ButtonItemCancelExecution.Enabled = False
        Me.ButtonItemCancelExecution.Image = My.Resources.Resources.media_stop_32
        Me.ButtonItemCancelExecution.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.ButtonItemCancelExecution.KeyTips = "C"
        Me.ButtonItemCancelExecution.Name = "ButtonItemCancelExecution"
        Me.ButtonItemCancelExecution.Shortcuts.Add(DevComponents.DotNetBar.eShortcut.F10)
        Me.SuperTooltip1.SetSuperTooltip(Me.ButtonItemCancelExecution, New DevComponents.DotNetBar.SuperTooltipInfo(resources.GetString("ButtonItemCancelExecution.SuperTooltip"), My.Resources.Messages.txtTrial1, resources.GetString("ButtonItemCancelExecution.SuperTooltip1"), Nothing, Nothing, CType(resources.GetObject("ButtonItemCancelExecution.SuperTooltip2"), DevComponents.DotNetBar.eTooltipColor), CType(resources.GetObject("ButtonItemCancelExecution.SuperTooltip3"), Boolean), CType(resources.GetObject("ButtonItemCancelExecution.SuperTooltip4"), Boolean), CType(resources.GetObject("ButtonItemCancelExecution.SuperTooltip5"), System.Drawing.Size)))
        resources.ApplyResources(Me.ButtonItemCancelExecution, "ButtonItemCancelExecution")
        '
        'ItemContainer22
        '
        Me.ItemContainer22.BackgroundStyle.Class = My.Resources.Messages.txtTrial1
        Me.ItemContainer22.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ItemContainer22.BeginGroup = True
        Me.ItemContainer22.CanCustomize = False
        Me.ItemContainer22.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.ItemContainer22.Name = "ItemContainer22"
        Me.ItemContainer22.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ButtonItemAddComment, Me.ButtonItemRemoveComment})
        '
        'ButtonItemAddComment
        '
        Me.ButtonItemAddComment.CanCustomize = False
        Me.ButtonItemAddComment.Image = My.Resources.Resources.comment1
        Me.ButtonItemAddComment.KeyTips = "A"
        Me.ButtonItemAddComment.Name = "ButtonItemAddComment"
        Me.SuperTooltip1.SetSuperTooltip(Me.ButtonItemAddComment, New DevComponents.DotNetBar.SuperTooltipInfo(resources.GetString("ButtonItemAddComment.SuperTooltip"), My.Resources.Messages.txtTrial1, resources.GetString("ButtonItemAddComment.SuperTooltip1"), Nothing, Nothing, CType(resources.GetObject("ButtonItemAddComment.SuperTooltip2"), DevComponents.DotNetBar.eTooltipColor), CType(resources.GetObject("ButtonItemAddComment.SuperTooltip3"), Boolean), CType(resources.GetObject("ButtonItemAddComment.SuperTooltip4"), Boolean), CType(resources.GetObject("ButtonItemAddComment.SuperTooltip5"), System.Drawing.Size)))
        resources.ApplyResources(Me.ButtonItemAddComment, "ButtonItemAddComment")
        '
        'ButtonItemRemoveComment
        '
        Me.ButtonItemRemoveComment.CanCustomize = False
        Me.ButtonItemRemoveComment.Image = My.Resources.Resources.comment2
        Me.ButtonItemRemoveComment.KeyTips = "U"
        Me.ButtonItemRemoveComment.Name = "ButtonItemRemoveComment"
        Me.SuperTooltip1.SetSuperTooltip(Me.ButtonItemRemoveComment, New DevComponents.DotNetBar.SuperTooltipInfo(resources.GetString("ButtonItemRemoveComment.SuperTooltip"), My.Resources.Messages.txtTrial1, resources.GetString("ButtonItemRemoveComment.SuperTooltip1"), Nothing, Nothing, CType(resources.GetObject("ButtonItemRemoveComment.SuperTooltip2"), DevComponents.DotNetBar.eTooltipColor), CType(resources.GetObject("ButtonItemRemoveComment.SuperTooltip3"), Boolean), CType(resources.GetObject("ButtonItemRemoveComment.SuperTooltip4"), Boolean), CType(resources.GetObject("ButtonItemRemoveComment.SuperTooltip5"), System.Drawing.Size)))
        resources.ApplyResources(Me.ButtonItemRemoveComment, "ButtonItemRemoveComment")
        '
        'RibbonBar10
        '
        Me.RibbonBar10.AutoOverflowEnabled = True
        Me.RibbonBar10.BackgroundMouseOverStyle.Class = My.Resources.Messages.txtTrial1
        Me.RibbonBar10.BackgroundMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.RibbonBar10.BackgroundStyle.Class = My.Resources.Messages.txtTrial1
        Me.RibbonBar10.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.RibbonBar10.ContainerControlProcessDialogKey = True
        Me.RibbonBar10.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ItemContainer8, Me.ButtonItem24})
        Me.RibbonBar10.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        resources.ApplyResources(Me.RibbonBar10, "RibbonBar10")
        Me.RibbonBar10.Name = "RibbonBar10"
        Me.RibbonBar10.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2010
        Me.RibbonBar10.TitleStyle.Class = My.Resources.Messages.txtTrial1
        Me.RibbonBar10.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.RibbonBar10.TitleStyleMouseOver.Class = My.Resources.Messages.txtTrial1
        Me.RibbonBar10.TitleStyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'ItemContainer8
        '
        Me.ItemContainer8.BackgroundStyle.Class = My.Resources.Messages.txtTrial1
        Me.ItemContainer8.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ItemContainer8.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.ItemContainer8.Name = "ItemContainer8"
        Me.ItemContainer8.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ItemContainer6})
        '
        'ItemContainer6
        '
        Me.ItemContainer6.BackgroundStyle.Class = My.Resources.Messages.txtTrial1
        Me.ItemContainer6.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ItemContainer6.Name = "ItemContainer6"
        Me.ItemContainer6.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ItemContainer7, Me.SliderItem2})
        '
        'ItemContainer7
        '
        Me.ItemContainer7.BackgroundStyle.Class = My.Resources.Messages.txtTrial1
        Me.ItemContainer7.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ItemContainer7.Name = "ItemContainer7"
        Me.ItemContainer7.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ButtonItem8})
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
        'BATEditorControl
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.Execution)
        Me.Name = "BATEditorControl"
        Me.Controls.SetChildIndex(Me.PanelExitInput, 0)
        Me.Controls.SetChildIndex(Me.SyntaxEditorMain, 0)
        Me.Controls.SetChildIndex(Me.Execution, 0)
        Me.PanelExitInput.ResumeLayout(False)
        Me.PanelExitInput.PerformLayout()
        Me.Execution.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Execution As DevComponents.DotNetBar.RibbonBarMergeContainer
    Friend WithEvents RibbonBar10 As DevComponents.DotNetBar.RibbonBar
    Friend WithEvents ItemContainer8 As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents ItemContainer6 As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents ItemContainer7 As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents ButtonItem8 As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents SliderItem2 As DevComponents.DotNetBar.SliderItem
    Friend WithEvents ButtonItem24 As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents RibbonBar3 As DevComponents.DotNetBar.RibbonBar
    Friend WithEvents ButtonItemRun As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ButtonItemCancelExecution As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents RibbonBar8 As DevComponents.DotNetBar.RibbonBar
    Friend WithEvents ButtonArgumentsNew As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ItemContainer14 As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents ButtonArgumentsDelete As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ButtonArgumentsEdit As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ButtonItem28 As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ItemContainer22 As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents ButtonItemAddComment As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ButtonItemRemoveComment As DevComponents.DotNetBar.ButtonItem

End Class
