' Declares the editor user control's ribbon, menu, dock and status items as WithEvents fields,
' together with Friend and private state fields and a Dispose override. Because the fields are
' WithEvents, handler methods declared with Handles attach to each item as soon as the field is
' assigned. None of the state fields is initialised here, so each one starts at its type's default
' value. Disposal first releases the component container and then passes control to
' UserControlEditorBase.
Imports System.Management.Automation
Imports TracerX
Imports System.Windows.Forms.Clipboard
Imports System.IO.Path
Imports PSP.Utils
Imports System.Diagnostics
Imports System.Management.Automation.Runspaces
Imports System.Net.WebUtility
Imports DevComponents.DotNetBar
Imports DevComponents.DotNetBar.Design
Imports System.ComponentModel
Imports System.Windows.Forms
Imports System.Windows.Forms.ToolStripManager
Imports DevComponents.DotNetBar.SyntaxEditor
Imports DevComponents.DotNetBar.Rendering
Imports ActiproSoftware.SyntaxEditor
Imports ActiproSoftware.Text
Imports ActiproSoftware.Text.Implementation
Imports ActiproSoftware.Text.Debugging
Imports ActiproSoftware.Products.SyntaxEditor
Imports System.Windows.Forms.MouseButtons
Imports PSP.Logging
Imports PSP.Components.EditorSnapin
Imports Microsoft.Data.Schema.ScriptDom

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated(), DoNotObfuscate()> _
Friend Partial Class PSEditorControl
    Inherits UserControlEditorBase

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' With WithEvents, assigning a new object to the field detaches the Handles-bound handlers
    ''' from the old instance and attaches them to the new one, so replacing one of these items
    ''' keeps its handlers working.
    ''' </summary>
    Friend WithEvents ButtonItem25 As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents BisHierImDebuggerAusführenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Codesigning As DevComponents.DotNetBar.RibbonBarMergeContainer
    Friend WithEvents RibbonBar13 As DevComponents.DotNetBar.RibbonBar
    Friend WithEvents ButtonItemSignScript As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ItemContainer5 As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents ButtonItem18 As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ButtonItem26 As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ItemContainer21 As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents ButtonItem27 As DevComponents.DotNetBar.ButtonItem
    ''' <summary>
    ''' Despite its name, this field is a CheckBoxItem, so it holds a Checked state rather than
    ''' behaving as a plain ButtonItem.
    ''' </summary>
    Friend WithEvents ButtonItem29 As DevComponents.DotNetBar.CheckBoxItem
    Friend WithEvents ItemContainer22 As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents ButtonItem14 As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ButtonItem20 As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents SyntaxCheckToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ItemContainer23 As DevComponents.DotNetBar.ItemContainer
    Friend WithEvents ButtonItem22 As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ButtonItem23 As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ToolStripMenuItemBlockComments As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BlockCommentToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents UncommentToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemLineIndenting As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents IncreaseLineIndentToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DecreaseLineIndentToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemBookmarks As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemToggleBookmark As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemEnableAllBookmarks As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemEnableBookmark As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemMoveNextBookmark As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemMovePrevBookmark As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemClearAllBookmarks As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ButtonItem30 As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents BarStatus As DevComponents.DotNetBar.Bar
    Friend WithEvents PanelDockContainer1 As DevComponents.DotNetBar.PanelDockContainer
    Friend WithEvents DockContainerItem1 As DevComponents.DotNetBar.DockContainerItem
    Friend WithEvents UserControlErrorList1 As PSP.UserControlErrorList
    Friend WithEvents OutliningToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CollapseAllOutliningToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExpandAllOutliningToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CollapseAllRegionToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExpandAllRegionToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

    ''' <summary>
    ''' These Friend fields can be read and written by any code in the same assembly, not just this
    ''' control, and they start as Nothing, False or 0 until something assigns them.
    ''' </summary>
    Friend mytempname As String
    Friend isDemandDebug As Boolean
    Friend _stepover As Integer
    Friend _haltOnNextStep As Integer
    Private _statustext As String
    Private _statuscolor As Integer
    ''' <summary>
    ''' The array starts as Nothing, so it has to be created before any element is read or written.
    ''' </summary>
    Private _linecolors As Color()
    Private _isSelectionRun As Boolean
    Private _dragdropfilename As String
    Private _isExecuting As Boolean
    Private _autostep As Boolean
    ''' <summary>
    ''' The member list is Nothing until it is assigned, so any use has to check it first.
    ''' </summary>
    Private _memberlist As ActiproSoftware.SyntaxEditor.IntelliPromptMemberList
    Private _errmsg As String
    Private _bar2v As Boolean
    Private _blocksyntaxcheck As Boolean
    Private _quoteText As String
    Private _debugpreference As String
    Private _ismodifiedscript As Boolean
    Private _isOldFileName As String
    Private _iscopyscript As Boolean
    ''' <summary>
    ''' The hit-test result starts as Nothing and holds whatever result was last stored in it.
    ''' </summary>
    Private _htr As ActiproSoftware.SyntaxEditor.SyntaxEditorHitTestResult
    Private _txtArgument As String
    Private _skipmodification As Boolean
    Private _toCursor As Integer
    Private _isCtrlK As Boolean
    Private _isCtrlM As Boolean
    Private _isLoaded As Boolean
    Private _fromcombo As Boolean
    Private _isUntitled As Boolean
#Region "EditorBaseClass Methods"


#End Region

    Private position As ActiproSoftware.SyntaxEditor.DocumentPosition

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Try/Finally makes sure the base class's Dispose runs even if disposing the component
        ' container throws.
        Try
            ' Components are released only on an explicit Dispose call; when disposing is False,
            ' as from a finalizer, they are left alone, and components is Nothing when the
            ' designer added none.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' The base class is disposed last, so this control's own components are already
            ' released before the inherited cleanup runs.
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
