' Carries one received message to DataReceivedEventHandler handlers, with the channel name and an
' untyped payload that handlers cast themselves.
Imports System.Management.Automation
Namespace Components.IPC
Public Delegate Sub DataReceivedEventHandler(ByVal sender As Object, ByVal e As DataReceivedEventArgs)

''' <summary>
''' One message received on a channel.
''' </summary>
Public Class DataReceivedEventArgs
    Inherits EventArgs

    Public ReadOnly ChannelName As String
    Public ReadOnly Data As Object

    Public Sub New(ByVal channelName As String, ByVal data As Object)
        Me.ChannelName = channelName
        Me.Data = data
    End Sub
End Class
End Namespace
