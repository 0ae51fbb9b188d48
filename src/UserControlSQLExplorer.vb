' Holds the fields of an explorer user control: the current path and object, a read-only flag, the
' tree node being processed, the checked nodes and a shared SQLRunSpace, plus small wrappers over
' native window calls.
Imports DevComponents.AdvTree
Imports System.Data.SqlClient
Imports DevComponents.DotNetBar
Imports DevComponents.DotNetBar.Rendering
Imports System.ComponentModel
Imports DevComponents.DotNetBar.Controls
Imports System.Collections.ObjectModel


<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class UserControlSQLExplorer
    Inherits System.Windows.Forms.UserControl

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer


    ''' <summary>
    ''' Converts the integer handle to an IntPtr and the native result back to Integer.
    ''' </summary>
    Private Shared Function ShowWindow(ByVal hwnd As Integer, ByVal nCmdShow As Integer) As Integer
        Return CInt(NativeAPI.Native.ShowWindow(New IntPtr(hwnd), nCmdShow))
    End Function
    ''' <summary>
    ''' Displays a window in its current state without activating it.
    ''' </summary>
    Private Const SW_SHOWNA As Integer = 8
    Private Const SW_HIDE As Integer = 0
    Friend Shared Function SetWindowPos( _
   ByVal hWnd As IntPtr, _
   ByVal hWndInsertAfter As IntPtr, _
   ByVal X As Int32, _
   ByVal Y As Int32, _
   ByVal cx As Int32, _
   ByVal cy As Int32, _
   ByVal uFlags As Int32) As Boolean
        Return NativeAPI.Native.SetWindowPos(hWnd, hWndInsertAfter, X, Y, cx, cy, uFlags)
    End Function

    ''' <summary>
    ''' Flag for SetWindowPos that stops the window being activated when it is moved or resized.
    ''' </summary>
    Private Const SWP_NOACTIVATE As Int32 = &H10

    Friend _readOnly As Boolean = False
    Friend _curPath As String = ""
    Public _curtaskfile As String = ""

    Private currentobjectType As String = ""
    Private currentfullpath As String = ""
    Private currentguid As String = ""


    Private _actualNode As Node
    Private _qtvisible As Boolean
    Private _runscriptfirsttime As Boolean = True
    Private inprocessnode As Boolean = False

    Public currentRunningScriptSQL As String = ""
    Public sqlrs As New SQLRunSpace
    ''' <summary>
    ''' Created with the control, so it starts empty rather than Nothing.
    ''' </summary>
    Public _CheckedNodes As New Collection(Of Node)

    Public Sub New()
        InitializeComponent()
    End Sub

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally makes the base class dispose even if disposing the container throws.
        Try
            ' The container is released only on explicit disposal, not from the finalizer.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
