' Declares the controls, timers, background workers and docking containers of a partial
' ribbon-style Windows Forms window, together with its private state fields, the Win32 and WinINet
' imports it can call, a CSS header constant and two execution events. Each WithEvents field lets
' Handles clauses in the class bind to that control's events. The DotNetBarManager, DockSites,
' Bars and PanelDockContainers form the docking layout. The Timer and BackgroundWorker fields
' split work between the UI thread and background threads. The #Region blocks group shared state
' such as the console buffer and cursor, the active editor references, and window sizing values.
Imports System.runtime.InteropServices
Imports PSP.Components.Module
Imports PSP.Components.Utilities
Imports PSP.Components.IPC
Imports PSP.Components.UserProfile
Imports PSP.Components.Profile
Imports DevComponents.DotNetBar
Imports System.Type
Imports System.ComponentModel
Imports System.Collections
Imports System.Management.Automation
Imports System.Management.Automation.Host
Imports System.Management.Automation.Runspaces
Imports System.Management.Automation.Internal.Host
Imports System.Reflection.Assembly
Imports System.Runtime.InteropServices.Marshal
Imports System.Net.Mail
Imports System.Security.Principal
Imports System.Windows.forms
Imports SCCSourceControl.UserControlFileSCC
Imports TracerX
Imports VSNetEditor.ScriptEditor
Imports VSNetEditor.ScriptEditor.BaseTypes
Imports PSP.ST.Components.WSManTool
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated(), _
 DoNotObfuscate()> _
Partial Friend Class PSPlusApp
    Inherits DevComponents.DotNetBar.Office2007RibbonForm

  'Required by the Windows Form Designer
  Private components As System.ComponentModel.IContainer

  ''' <summary>
  ''' Because this field is WithEvents, assigning a new instance to it moves any Handles-bound
  ''' handlers onto the new object and detaches them from the old one.
  ''' </summary>
  Friend WithEvents PlusHost1 As PSP.PlusHost
  ''' <summary>
  ''' The DotNetBarManager coordinates the Bar objects that dock into the eight DockSite fields
  ''' declared after it.
  ''' </summary>
  Friend WithEvents DotNetBarManager1 As DevComponents.DotNetBar.DotNetBarManager
  Friend WithEvents DockSite4 As DevComponents.DotNetBar.DockSite
  Friend WithEvents DockSite1 As DevComponents.DotNetBar.DockSite
  Friend WithEvents DockSite2 As DevComponents.DotNetBar.DockSite
  Friend WithEvents DockSite3 As DevComponents.DotNetBar.DockSite
  Friend WithEvents DockSite5 As DevComponents.DotNetBar.DockSite
  Friend WithEvents DockSite6 As DevComponents.DotNetBar.DockSite
  Friend WithEvents DockSite7 As DevComponents.DotNetBar.DockSite
  Friend WithEvents DockSite8 As DevComponents.DotNetBar.DockSite
  Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
  Friend WithEvents BarVariables As DevComponents.DotNetBar.Bar
  Friend WithEvents DockContainerItem2 As DevComponents.DotNetBar.DockContainerItem
  Friend WithEvents PanelDockContainer2 As DevComponents.DotNetBar.PanelDockContainer
  Friend WithEvents DockContainerItem3 As DevComponents.DotNetBar.DockContainerItem
  Friend WithEvents UserControlVar As PSP.VarControl
  ''' <summary>
  ''' Windows Forms timers raise Tick on the UI thread, so their handlers can touch controls
  ''' directly, but a slow handler blocks the window while it runs. The same holds for each Timer
  ''' field in this class.
  ''' </summary>
  Friend WithEvents consolesizeTimer As System.Windows.Forms.Timer
  Friend WithEvents SuperTooltip1 As DevComponents.DotNetBar.SuperTooltip
  Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
  Friend WithEvents ImageListIntellisense As System.Windows.Forms.ImageList
  Friend WithEvents TimerRefreshSizeNativeApp As System.Windows.Forms.Timer
  Friend WithEvents QatCustomizeItem1 As DevComponents.DotNetBar.QatCustomizeItem
  Friend WithEvents TimerPrintScreen As System.Windows.Forms.Timer
  Friend WithEvents CtrlCTimer As System.Windows.Forms.Timer
  Friend WithEvents TimerFocusInlineEditor As System.Windows.Forms.Timer
  Friend WithEvents TimerHostReady As System.Windows.Forms.Timer
  Friend WithEvents ct As PSP.ST.Components.ConsoleControl
  Friend WithEvents ToolStripButton1 As System.Windows.Forms.ToolStripButton
  ''' <summary>
  ''' DoWork runs on a thread-pool thread and must not touch controls. When the worker is started
  ''' from the UI thread, ProgressChanged and RunWorkerCompleted come back on the UI thread, so
  ''' results should be applied there.
  ''' </summary>
  Friend WithEvents BackgroundWorker1 As System.ComponentModel.BackgroundWorker
  Friend WithEvents PanelDockContainer1 As DevComponents.DotNetBar.PanelDockContainer
  Friend WithEvents DockContainerItem1 As DevComponents.DotNetBar.DockContainerItem
  Friend WithEvents UserControlCommandHistory As PSP.TranscriptControl
  ''' <summary>
  ''' This second worker follows the same threading rule as BackgroundWorker1: its DoWork must not
  ''' touch controls directly.
  ''' </summary>
  Friend WithEvents BackgroundWorkerInitISense As System.ComponentModel.BackgroundWorker
  Friend WithEvents TimerWS As System.Windows.Forms.Timer
  Friend WithEvents BarSolutionTree As DevComponents.DotNetBar.Bar
  Friend WithEvents PanelDockContainer4 As DevComponents.DotNetBar.PanelDockContainer
  Friend WithEvents DockContainerItem5 As DevComponents.DotNetBar.DockContainerItem
  Friend WithEvents UserControlRemote As PSP.UserControlRemote
  Friend WithEvents ButtonItemRunElevated As DevComponents.DotNetBar.ButtonItem
  Friend WithEvents BarMainApp As PSP.UserControlBar
  Friend WithEvents Panel1 As System.Windows.Forms.Panel
  Friend WithEvents Panel2 As System.Windows.Forms.Panel
  Friend WithEvents PanelDockContainerConsole As DevComponents.DotNetBar.PanelDockContainer
  Friend WithEvents PanelDockContainerGettingStarted As DevComponents.DotNetBar.PanelDockContainer
  Friend WithEvents DockContainerItemGettingStarted As DevComponents.DotNetBar.DockContainerItem
  Friend WithEvents DockContainerItemConsole As DevComponents.DotNetBar.DockContainerItem
  Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
  Friend WithEvents LabelPosition As DevComponents.DotNetBar.LabelItem
  Friend WithEvents TimerAutoSave As System.Windows.Forms.Timer
  Friend WithEvents DockContainerError As DevComponents.DotNetBar.DockContainerItem
  Friend WithEvents ItemContainer15 As DevComponents.DotNetBar.ItemContainer
  Friend WithEvents ButtonItemOptionsMain As DevComponents.DotNetBar.ButtonItem
  Friend WithEvents ButtonItemExit As DevComponents.DotNetBar.ButtonItem
  Friend WithEvents ButtonItemSaveFile As DevComponents.DotNetBar.ButtonItem
  Friend WithEvents ButtonItemSaveAs As DevComponents.DotNetBar.ButtonItem
  Friend WithEvents ButtonItemCut As DevComponents.DotNetBar.ButtonItem
  Friend WithEvents ItemContainer16 As DevComponents.DotNetBar.ItemContainer
  Friend WithEvents ButtonItemStopExecution As DevComponents.DotNetBar.ButtonItem
  Friend WithEvents buttonChangeStyle As DevComponents.DotNetBar.ButtonItem
  Friend WithEvents ButtonStyleOffice2010Blue As DevComponents.DotNetBar.ButtonItem
  Friend WithEvents ButtonStyleOffice2010Server As DevComponents.DotNetBar.ButtonItem
  Friend WithEvents ButtonStyleOffice2010Black As DevComponents.DotNetBar.ButtonItem
  Friend WithEvents ButtonStyleWindow7 As DevComponents.DotNetBar.ButtonItem
  Friend WithEvents buttonStyleOffice2007Blue As DevComponents.DotNetBar.ButtonItem
  Friend WithEvents buttonStyleOffice2007Black As DevComponents.DotNetBar.ButtonItem
  Friend WithEvents buttonStyleOffice2007Silver As DevComponents.DotNetBar.ButtonItem
  Friend WithEvents buttonVistaGlass As DevComponents.DotNetBar.ButtonItem
  Friend WithEvents buttonStyleCustom As DevComponents.DotNetBar.ColorPickerDropDown
  Friend WithEvents StyleManager1 As DevComponents.DotNetBar.StyleManager
  Friend WithEvents AppCommandTheme As DevComponents.DotNetBar.Command
  Friend WithEvents ItemContainer4 As DevComponents.DotNetBar.ItemContainer
  Friend WithEvents ItemContainer17 As DevComponents.DotNetBar.ItemContainer
  Friend WithEvents ItemContainer18 As DevComponents.DotNetBar.ItemContainer
  Friend WithEvents labelItemRecentDoc As DevComponents.DotNetBar.LabelItem
  Friend WithEvents ItemContainer19 As DevComponents.DotNetBar.ItemContainer
  Friend WithEvents ButtonItemClear As DevComponents.DotNetBar.ButtonItem
  Friend WithEvents QItemContainer21 As DevComponents.DotNetBar.ItemContainer
  Friend WithEvents QItemContainer20 As DevComponents.DotNetBar.ItemContainer
  Friend WithEvents QItemContainer13 As DevComponents.DotNetBar.ItemContainer
  ''' <summary>
  ''' Eleven numbered ButtonItems, ButDoc1 through ButDoc11, are declared consecutively here as
  ''' separate fields rather than as an array.
  ''' </summary>
  Friend WithEvents ButDoc1 As DevComponents.DotNetBar.ButtonItem
  Friend WithEvents ButDoc2 As DevComponents.DotNetBar.ButtonItem
  Friend WithEvents ButDoc3 As DevComponents.DotNetBar.ButtonItem
  Friend WithEvents ButDoc4 As DevComponents.DotNetBar.ButtonItem
  Friend WithEvents ButDoc5 As DevComponents.DotNetBar.ButtonItem
  Friend WithEvents ButDoc6 As DevComponents.DotNetBar.ButtonItem
  Friend WithEvents ButDoc7 As DevComponents.DotNetBar.ButtonItem
  Friend WithEvents ButDoc8 As DevComponents.DotNetBar.ButtonItem
  Friend WithEvents ButDoc9 As DevComponents.DotNetBar.ButtonItem
  Friend WithEvents ButDoc10 As DevComponents.DotNetBar.ButtonItem
  Friend WithEvents ButDoc11 As DevComponents.DotNetBar.ButtonItem
  Friend WithEvents ItemContainer21 As DevComponents.DotNetBar.ItemContainer
  ''' <summary>
  ''' Five numbered ButtonItems, lockbut1 through lockBut5, follow; the names differ in
  ''' capitalisation, but VB treats them case-insensitively.
  ''' </summary>
  Friend WithEvents lockbut1 As DevComponents.DotNetBar.ButtonItem
  Friend WithEvents lockbut2 As DevComponents.DotNetBar.ButtonItem
  Friend WithEvents lockbut3 As DevComponents.DotNetBar.ButtonItem
  Friend WithEvents lockBut4 As DevComponents.DotNetBar.ButtonItem
  Friend WithEvents lockBut5 As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ReloadFromDiskToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

#Region "Members"
  Dim _isEditorlaunch As Boolean  'Default is false
  Dim _editorloaded As Boolean
  ''' <summary>
  ''' The array stays Nothing until assigned, so any code that reads it must first check that it has
  ''' been filled.
  ''' </summary>
  Dim _consolebuffer(,) As BufferCell 'Buffer used to do console refresh
  Dim _consolecursor As Coordinates 'Cursor to move console on refresh
  Dim _sctype As System.Type
  Dim bi As ButtonItem
  ''' <summary>
  ''' These Integer fields start at 0 and keep that value until something assigns them.
  ''' </summary>
  Dim _bagWidth As Integer
  Dim _bagHeight As Integer
  Dim _bagtop As Integer
  Dim _bagleft As Integer
  Dim _bagmini As Integer
  Dim _bagqedit As Boolean
  Dim _minimode_topmost As Boolean
  Dim _isActive As Boolean
  Dim _returnSolutions As Boolean
  Dim _noresponse As Boolean
  Dim _quotetext As String
    Dim _oldSize As System.Drawing.Size
  Dim _propertyobject As Object
  Dim _propertyIsSelection As Boolean
  Dim _exitClosed As Boolean
  Private defaultFormBorderStyle As FormBorderStyle
  Private firstInstance As Boolean
  ''' <summary>
  ''' A Mutex can only be released by the thread that acquired it; releasing it from another thread
  ''' throws.
  ''' </summary>
  Private mut As System.Threading.Mutex
    Dim bhelpformcurrent As Boolean
#End Region

    ''' <summary>
    ''' The value is &amp;H86, decimal 134, declared as a 64-bit Long. Passing it to the SendMessage
    ''' import below needs a conversion to UInt32.
    ''' </summary>
    Private Const WM_NCACTIVATE As Long = &H86&
#Region "Height/Width"
    ''' <summary>
    ''' After ReleaseCapture, sending WM_NCLBUTTONDOWN with HTBOTTOMRIGHT as wParam makes Windows
    ''' start a bottom-right resize drag, as if the user had pressed the mouse on that corner of the
    ''' frame.
    ''' </summary>
    Private Const WM_NCLBUTTONDOWN As Integer = 161 '0xA1
    Private Const HTBOTTOMRIGHT As Integer = 17
    ''' <summary>
    ''' SetWindowPos returns True on success. hWndInsertAfter picks the Z-order slot, and uFlags can
    ''' tell it to skip the move, the resize or the Z-order change.
    ''' </summary>
    <DllImport("user32.dll", EntryPoint:="SetWindowPos", CharSet:=CharSet.Auto, CallingConvention:=CallingConvention.StdCall)> _
    Friend Shared Function SetWindowPos(ByVal hWnd As IntPtr, ByVal hWndInsertAfter As IntPtr, ByVal X As Int32, ByVal Y As Int32, ByVal cx As Int32, ByVal cy As Int32, ByVal uFlags As Int32) As Boolean
    End Function

    ''' <summary>
    ''' ReleaseCapture frees mouse capture held by a window of the calling thread, which must happen
    ''' before a synthetic non-client mouse message can start a system drag.
    ''' </summary>
    Friend Declare Sub ReleaseCapture Lib "User32" ()
    ''' <summary>
    ''' Because hWnd, wParam and lParam are IntPtr, this import stays pointer-sized in both 32-bit
    ''' and 64-bit processes. The result is whatever the receiving window procedure returns.
    ''' </summary>
    <DllImport("user32.dll", EntryPoint:="SendMessage")> _
    Friend Shared Function SendMessage(ByVal hWnd As IntPtr, ByVal Msg As UInt32, ByVal wParam As IntPtr, ByVal lParam As IntPtr) As IntPtr
    End Function


#End Region

    ''' <summary>
    ''' Being a Const, this string is fixed when compiled. It defines fonts and colours for h1, h3,
    ''' p and li elements, to be placed ahead of HTML body content.
    ''' </summary>
    Const htmlheader As String = "<header><style>" & vbCrLf & _
        "h1 { font-size: 20 pt; color: blue; font-style: italic }" & vbCrLf & _
        "h3 { font-size: 10 pt; color: darkblue; font-style: italic }" & vbCrLf & _
        "p,li  { font-size: 12 pt; font-family: helvetica; font-variant: normal; font-style: normal; }" & vbCrLf & _
        "</style></head>"

    ''' <summary>
    ''' RaiseEvent calls subscribers synchronously on the raising thread in subscription order, and
    ''' it does nothing when no handler is attached.
    ''' </summary>
    Public Event onExecutionStart As onExecutionStartEventHandler
    Public Event onExecutionEnd As onExecutionEndEventHandler

    Private _tabStrip As TabStrip
#Region "Open file"

    ''' <summary>
    ''' The collection is Nothing until created, so adding to it before then throws
    ''' NullReferenceException.
    ''' </summary>
    Private releasedoc As System.Collections.ObjectModel.Collection(Of String)
    Private _threadinit As Boolean
    ''' <summary>
    ''' These three Friend fields can be read and replaced by any code in the same assembly, so they
    ''' must be kept in step whenever the active editor changes.
    ''' </summary>
    Friend _activeEdit As ActiproSoftware.SyntaxEditor.SyntaxEditor
    Friend _activeBar As DevComponents.DotNetBar.Bar
    Friend _ActiveEditor As UserControlEditorBase

    Private Declare Function GetForegroundWindow Lib "user32" () As Integer
    Private Declare Function GetParent Lib "User32" (ByVal hWnd As Integer) As Integer
    ''' <summary>
    ''' Only one window can be locked at a time; calling LockWindowUpdate with 0 unlocks it and
    ''' repaints the window.
    ''' </summary>
    Private Declare Function LockWindowUpdate Lib "user32" (ByVal hWnd As Integer) As Integer
    Private Declare Function GetDesktopWindow Lib "user32" () As Integer
    ''' <summary>
    ''' This binds the ANSI entry point. The lpClassName string must be pre-filled to at least
    ''' nMaxCount characters, because the Declare marshaller passes it as a writable buffer and
    ''' copies changes back. The return value is the number of characters written, or 0 on failure.
    ''' </summary>
    Private Declare Function GetClassName Lib "user32" Alias "GetClassNameA" (ByVal hwnd As Integer, ByVal lpClassName As String, ByVal nMaxCount As Integer) As Integer
    ''' <summary>
    ''' SetLastError:=True keeps the Win32 error code so Marshal.GetLastWin32Error can read it after
    ''' a zero (failed) return.
    ''' </summary>
    <DllImport("wininet.dll", EntryPoint:="DeleteUrlCacheEntry", SetLastError:=True)> _
    Private Shared Function DeleteUrlCacheEntry(ByVal lpszUrlName As String) As Integer
    End Function


    ''' <summary>
    ''' The value 5 is the standard Win32 access-denied code, for comparison with
    ''' Marshal.GetLastWin32Error after a failed native call.
    ''' </summary>
    Public Const ERROR_ACCESS_DENIED As Integer = 5

#End Region

End Class
