' Declares the designer-generated half of a partial Windows Forms user control that presents a
' tree of scripts, one-liners and folders. It holds the toolbar and context-menu items, the events
' the control raises to its host, tree-editing and search state, message text, and the disposal
' override. The events are its outward interface: whatever host subscribes receives the execute,
' save and pane requests. Fields here start as Nothing, False or zero until other members of the
' class assign them.
Option Strict On
Option Explicit On
Imports System.Xml
Imports System.Runtime.InteropServices
Imports System.Collections.ObjectModel
Imports System.IO
Imports System.Windows.Forms
Imports System.Collections.Generic
Imports System.Text
Imports System.Management.Automation.Runspaces
Imports System.Management.Automation
Imports System.Drawing
Imports System.ComponentModel

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class TreeViewSelector
    Inherits System.Windows.Forms.UserControl

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets methods with Handles clauses in the class attach to these toolbar and menu
    ''' items.
    ''' </summary>
    Friend WithEvents ToolStripButton9 As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ToolStripLabel1 As DevComponents.DotNetBar.LabelItem
    Friend WithEvents ExecuteRemoteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripButtonLocal As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ToolStripButtonRemote As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ToolStripMenuItemEmail As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripButton10 As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ToolStripMenuItemGetShareScript As ToolStripMenuItem
    Friend WithEvents PublishNetworkToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripButton5 As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ToolStripSeparator8 As ToolStripSeparator
    Friend WithEvents TrustAssuranceToolStripMenuItem As ToolStripMenuItem

    ''' <summary>
    ''' The folder node and an enter time are kept together as the current folder context.
    ''' </summary>
    Private _currentFolderNode As TreeNode
    Private _currentEnterTime As DateTime

    ''' <summary>
    ''' RaiseEvent on any of these with no subscriber does nothing, so the control works unhosted
    ''' but its requests then have no effect.
    ''' </summary>
    Public Event ExecuteStatement As ExecuteStatementEventHandler
    Public Event ExecuteStatementAndReturn As ExecuteStatementAndReturnEventHandler
    Public Event ExecuteCode As ExecuteCodeEventHandler
    Public Event QueryConsoleText As QueryConsoleTextEventHandler
    Public Event QueryScriptPath As QueryScriptPathEventHandler
    Public Event Saved As SavedEventHandler
    Public Event ExecuteAction As ExecuteActionEventHandler
    Public Event LoadNewPane As LoadNewPaneEventHandler
    Public Event eEmailSetting As eEmailSettingEventHandler
    Public Event eSetBreakHandler As eSetBreakHandlerEventHandler
    Dim _qtvisible As Boolean
    Private _IsLabelEditMode As Boolean
    Private _menuLock As Boolean
    ''' <summary>
    ''' Declared without New, so it stays Nothing until assigned and must be created before use.
    ''' </summary>
    Dim _autoselect As Dictionary(Of Integer, Boolean)
    ''' <summary>
    ''' Also Nothing until created; it collects node references, not copies of nodes.
    ''' </summary>
    Dim _delnodes As Collection(Of TreeNode)

    '''''''''''''''''''''''
    ' Validate Test
    '''''''''''''''''''''''

    Private Shared Function ShowWindow(ByVal hwnd As Integer, ByVal nCmdShow As Integer) As Integer
        ' The Integer handle is turned into an IntPtr for the native call, and CInt makes the
        ' result's narrowing explicit under Option Strict.
        Return CInt(NativeAPI.Native.ShowWindow(New IntPtr(hwnd), nCmdShow))
    End Function
    ''' <summary>
    ''' In the Win32 API this value shows a window in its current state without activating it.
    ''' </summary>
    Private Const SW_SHOWNA As Integer = 8

    Friend Shared Function SetWindowPos(ByVal hWnd As IntPtr, ByVal hWndInsertAfter As IntPtr, ByVal X As Integer, ByVal Y As Integer, ByVal cx As Integer, ByVal cy As Integer, ByVal uFlags As Integer) As Boolean
        Return NativeAPI.Native.SetWindowPos(hWnd, hWndInsertAfter, X, Y, cx, cy, uFlags)
    End Function
    ''' <summary>
    ''' In the Win32 API this flag moves or sizes a window without activating it.
    ''' </summary>
    Private Const SWP_NOACTIVATE As Integer = 16

    ''' <summary>
    ''' Holds the last schema validation event, and is Nothing when none has been recorded.
    ''' </summary>
    Private xmlValidationError As System.Xml.Schema.ValidationEventArgs

    '''''''''''''''''''''''''
    Private _target As TreeNode
    ''' <summary>
    ''' These node fields are references into the live tree and are Nothing until an operation sets
    ''' them.
    ''' </summary>
    Private _current As TreeNode
    Private _nodeToChange As TreeNode
    Private _nodeInsertAfter As TreeNode
    Private _nodeInsertBefore As TreeNode
    ''''''''''''''''''''''''''

    Private _actualNode As TreeNode

    Private _refreshed As Boolean

#Region " Friend Constants "

    Private Const DIALOG_TITLE_DELETE As String = "Confirm Delete"
    Private Const DIALOG_TITLE_OPEN As String = "Open Saved Tree"
    Private Const DIALOG_TITLE_SAVE As String = "Confirm Save"
    Private Const DIALOG_TITLE_SAVE_ERROR As String = "Save Error"

    Private Const MENUITEM_COLLAPSE As String = "Collapse"
    Private Const MENUITEM_EXPAND As String = "Expand"
    Private Const NEW_SCRIPT As String = "New Script"
    Private Const NEW_ONELINER As String = "New One-Liner"
    Private Const NEW_FOLDER As String = "New Folder"

    Private Const MSG_CONFIRM_ITEM_DELETE As String = "Are you sure you wish to remove this node: "
    ''' <summary>
    ''' The &amp; joins constant strings at compile time, so the message is still a constant.
    ''' </summary>
    Private Const MSG_CONFIRM_SAVE_ONOPEN As String = "The current tree has changed." & _
        " Do you want to save it first?"
    Private Const MSG_INVALID_SAVED_TREE As String = "Your saved tree is invalid and may have been" & _
        " modified outside of the application."
    Private Const MSG_CONFIRM_SELECTED_DELETE As String = "Verify that you wish to remove selected item(s)."
    Private Const MSG_NO_SELECTION_DELETE As String = "You did not select anything to remove."
    ''' <summary>
    ''' Pairs with XML_DEFAULT_FILE: saving over the default tree is refused with this text.
    ''' </summary>
    Private Const MSG_SAVE_DEFAULT_ERROR As String = "You can not overwrite the default tree." & _
        " Save it using a different name."

    Private Const XML_DEFAULT_FILE As String = "Getting Started.xml"
    Private Const XML_SCHEMA_FILE As String = "solutionsetschema.xsd"
#End Region

#Region "Metrics"
    ''' <summary>
    ''' A fixed size of 128 used by the metrics fields below.
    ''' </summary>
    Private Const MAPSIZE As Integer = 128
    Private NodeCount As Integer
    Private FolderCount As Integer
    Private NodeMap As String
#End Region '************************************

#Region "FindDialog"
    ''' <summary>
    ''' Shared by repeated find steps: one flag marks the search as finished and a counter records
    ''' matches.
    ''' </summary>
    Private endSearch As Boolean
    Private searchFound As Integer
#End Region '***************************************

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Finally makes sure the base class disposes even if disposing the components throws.
        Try
            ' When disposing is False (the finalizer path), managed components are left alone.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
