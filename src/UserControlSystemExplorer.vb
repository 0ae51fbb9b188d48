' Designer-generated partial UserControl that holds explorer state: a read-only flag, the current
' folder path, task file, full path, GUID and grid item collection. It raises events for actions,
' status and pane updates. It also wraps two native window calls, one to show a window and one to
' position it, with the flags they use.
Imports System.IO
Imports TracerX
Imports PSP.Utils
Imports DevComponents.DotNetBar
Imports System.ComponentModel
Imports System.Xml.Serialization
Imports DevComponents.AdvTree
Imports System.Management.Automation
Imports System.Management.Automation.Host
Imports Microsoft.PowerShell.Commands
Imports Datagram1
Imports System.Data.OleDb
Imports System.Security
Imports System.Runtime.InteropServices
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class UserControlSystemExplorer
    Inherits System.Windows.Forms.UserControl

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes the base Dispose run even if disposing the components throws.
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    Friend _readOnly As Boolean = False

    ''' <summary>
    ''' An empty string means no folder is current, so checks should compare against "" rather than
    ''' Nothing.
    ''' </summary>
    Friend _curPath As String = ""   'Current path name; empty string if no folder.
    Public _curtaskfile As String = ""

    Private currentfullpath As String = ""
    Private currentguid As String = ""
    Private currentgc As System.Windows.Forms.GridItemCollection = Nothing


    Public Event ExecuteAction As ExecuteActionEventHandler
    Public Event eUpdateStatus As eUpdateStatusEventHandler
    Public Event eUpdatePane As eUpdatePaneEventHandler

    ''' <summary>
    ''' Converts the Integer handle to an IntPtr for the native call and narrows the native result
    ''' back to Integer.
    ''' </summary>
    Private Shared Function ShowWindow(ByVal hwnd As Integer, ByVal nCmdShow As Integer) As Integer
        Return CInt(NativeAPI.Native.ShowWindow(New IntPtr(hwnd), nCmdShow))
    End Function
    Friend Shared Function SetWindowPos(ByVal hWnd As IntPtr, ByVal hWndInsertAfter As IntPtr, ByVal X As Integer, ByVal Y As Integer, ByVal cx As Integer, ByVal cy As Integer, ByVal uFlags As Integer) As Boolean
        Return NativeAPI.Native.SetWindowPos(hWnd, hWndInsertAfter, X, Y, cx, cy, uFlags)
    End Function
    ''' <summary>
    ''' Win32 show command that displays a window in its current state without activating it.
    ''' </summary>
    Private Const SW_SHOWNA As Integer = 8

    ''' <summary>
    ''' Win32 SetWindowPos flag that keeps the positioned window from being activated.
    ''' </summary>
    Private Const SWP_NOACTIVATE As Integer = &H10

    Public Sub New()
        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu
    End Sub


    Private _runscriptfirsttime As Boolean = True
End Class ' UserControlSystemExplorer
