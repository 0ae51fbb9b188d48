Imports System.IO

Namespace Components.IPC
    ''' <summary>
    ''' Passes data between running instances of the program without window messages: each
    ''' message is a file in a folder per channel under the temp folder, picked up by the
    ''' listening instance every half second on its UI thread.
    ''' </summary>
    Friend Class CopyData
        Public Event DataReceived As DataReceivedEventHandler

        ''' <summary>
        ''' Names of the channels this instance listens on.
        ''' </summary>
        Public ReadOnly Channels As New List(Of String)

        Private WithEvents _timer As Timer

        ''' <summary>
        ''' Starts listening; call it on the thread of the window whose handle is given.
        ''' </summary>
        Public Sub AssignHandle(ByVal handle As IntPtr)
            _timer = New Timer With {.Interval = 500, .Enabled = True}
        End Sub

        Private Shared Function ChannelFolder(ByVal channel As String) As String
            Return Path.Combine(Path.GetTempPath(), "PSP.IPC." & channel)
        End Function

        ''' <summary>
        ''' Hands data to the instance listening on channel. The first line of the message is the
        ''' sender's process id, so an instance never reads its own messages.
        ''' </summary>
        Public Shared Sub Send(ByVal channel As String, ByVal data As PowerShellPlusFile)
            Dim folder As String = ChannelFolder(channel)
            Directory.CreateDirectory(folder)
            Dim tmp As String = Path.Combine(folder, DateTime.Now.Ticks & "-" & Guid.NewGuid.ToString & ".tmp")
            File.WriteAllText(tmp, Process.GetCurrentProcess.Id & vbLf & data.CommandLine)
            File.Move(tmp, Path.ChangeExtension(tmp, ".msg"))
        End Sub

        Private Sub _timer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles _timer.Tick
            For Each channel As String In Channels.ToArray
                Dim folder As String = ChannelFolder(channel)
                If Not Directory.Exists(folder) Then Continue For
                Dim files As String() = Directory.GetFiles(folder, "*.msg")
                Array.Sort(files)
                For Each f As String In files
                    Dim text As String
                    Try
                        text = File.ReadAllText(f)
                        If text.StartsWith(Process.GetCurrentProcess.Id & vbLf) Then Continue For
                        File.Delete(f)
                    Catch ex As IOException
                        Continue For
                    End Try
                    Dim data As New PowerShellPlusFile With {.CommandLine = text.Substring(text.IndexOf(vbLf) + 1)}
                    RaiseEvent DataReceived(Me, New DataReceivedEventArgs(channel, data))
                Next
            Next
        End Sub
    End Class
End Namespace
