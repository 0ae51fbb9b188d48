Imports System.Management.Automation
Namespace Components.IPC
''' <summary>
''' Standard sender-and-arguments shape, so any method with this signature can handle the event.
''' </summary>
Public Delegate Sub DataReceivedEventHandler(ByVal sender As Object, ByVal e As DataReceivedEventArgs)

End Namespace
