Imports System.Runtime.InteropServices
Imports System.Security.Permissions

Namespace Global.WebControl

    ''' <summary>
    ''' A WebBrowser that also reports failed navigations through NavigateError. The browser's
    ''' own events interface is joined through CreateSink; where no such interface exists (no
    ''' ActiveX browser), the event is simply never raised.
    ''' </summary>
    Public Class WebBrowser2
        Inherits System.Windows.Forms.WebBrowser

        Public Event NavigateError(ByVal sender As Object, ByVal e As WebBrowserNavigateErrorEventArgs)

        ''' <summary>
        ''' Set by the owner after the first completed navigation; the owner then keeps later
        ''' links out of this control.
        ''' </summary>
        Public Property inout As Boolean = False

        Private cookie As AxHost.ConnectionPointCookie
        Private helper As WebBrowser2EventHelper

        <PermissionSet(SecurityAction.LinkDemand, Name:="FullTrust")> _
        Protected Overrides Sub CreateSink()
            MyBase.CreateSink()
            Try
                helper = New WebBrowser2EventHelper(Me)
                cookie = New AxHost.ConnectionPointCookie(Me.ActiveXInstance, helper, GetType(DWebBrowserEvents2))
            Catch ex As Exception
                cookie = Nothing
            End Try
        End Sub

        <PermissionSet(SecurityAction.LinkDemand, Name:="FullTrust")> _
        Protected Overrides Sub DetachSink()
            If cookie IsNot Nothing Then
                cookie.Disconnect()
                cookie = Nothing
            End If
            MyBase.DetachSink()
        End Sub

        Protected Overridable Sub OnNavigateError(ByVal e As WebBrowserNavigateErrorEventArgs)
            RaiseEvent NavigateError(Me, e)
        End Sub

        Private Class WebBrowser2EventHelper
            Inherits StandardOleMarshalObject
            Implements DWebBrowserEvents2

            Private ReadOnly parent As WebBrowser2

            Public Sub New(ByVal parent As WebBrowser2)
                Me.parent = parent
            End Sub

            Public Sub NavigateError(ByVal pDisp As Object, ByRef url As Object, ByRef frame As Object, ByRef statusCode As Object, ByRef cancel As Boolean) Implements DWebBrowserEvents2.NavigateError
                Dim e As New WebBrowserNavigateErrorEventArgs(CStr(url), CStr(frame), CInt(statusCode), cancel)
                parent.OnNavigateError(e)
                cancel = e.Cancel
            End Sub
        End Class

    End Class

    Public Class WebBrowserNavigateErrorEventArgs
        Inherits EventArgs

        Public Sub New(ByVal url As String, ByVal frame As String, ByVal statusCode As Integer, ByVal cancel As Boolean)
            Me.Url = url
            Me.Frame = frame
            Me.StatusCode = statusCode
            Me.Cancel = cancel
        End Sub

        Public Property Url As String
        Public Property Frame As String
        Public Property StatusCode As Integer
        Public Property Cancel As Boolean
    End Class

    ''' <summary>
    ''' The part of the browser's event interface that is listened to (NavigateError, DISPID 271).
    ''' </summary>
    <ComImport(), Guid("34A715A0-6587-11D0-924A-0020AFC7AC4D"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch), TypeLibType(TypeLibTypeFlags.FHidden)> _
    Public Interface DWebBrowserEvents2
        <DispId(271)> _
        Sub NavigateError(<[In](), MarshalAs(UnmanagedType.IDispatch)> ByVal pDisp As Object, <[In]()> ByRef url As Object, <[In]()> ByRef frame As Object, <[In]()> ByRef statusCode As Object, <[In](), Out()> ByRef cancel As Boolean)
    End Interface

End Namespace
