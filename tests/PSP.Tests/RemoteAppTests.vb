' Remoting configurations in the running program.
<Collection("App")>
Public Class RemoteAppTests
    Private ReadOnly _app As AppFixture

    Public Sub New(ByVal app As AppFixture)
        _app = app
    End Sub

    ' Job: start an interactive remote session. The panel's Start button sends Enter-PSSession
    ' for the selected configuration to the console; without WinRM the console shows the
    ' engine's error and the session stays local.
    <Fact>
    Public Sub StartingASessionShowsTheRemotingErrorInTheConsole()
        _app.Ui(Sub()
                    Dim uc = _app.App.UserControlRemote
                    uc.AddRemote(New ClassRemoteEntry With {.SetupName = "NoWinRM", .Computers = "nohost", .Username = "<CurrentUser>"})
                    RemoteTests.Click(uc, "ToolStripButtonInteractive_Click")
                    uc.RemoveRemote("NoWinRM")
                End Sub)
        Dim sent As String = "Enter-PSSession -ComputerName nohost  -Authentication Default"
        Dim shown As String = ""
        Dim until As Date = Date.Now.AddSeconds(30)
        While Date.Now < until AndAlso Not shown.Contains(vbLf & "Enter-PSSession:")
            Threading.Thread.Sleep(200)
            Dim text As String = _app.ConsoleText
            If text.Contains(sent) Then shown = text.Substring(text.LastIndexOf(sent))
        End While
        Assert.Contains(vbLf & "Enter-PSSession:", shown)
        Assert.False(_app.Ui(Function() _app.App.PlusHost1.PSPlusHost.IsRunspacePushed))
    End Sub
End Class
