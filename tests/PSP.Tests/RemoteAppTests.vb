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
        _app.WaitForPrompt()
        Dim uc = _app.App.UserControlRemote
        _app.Ui(Sub() uc.AddRemote(New ClassRemoteEntry With {.SetupName = "NoWinRM", .Computers = "nohost", .Username = "<CurrentUser>"}))
        Dim prompts As Integer = _app.Prompts
        Try
            _app.Click(uc.ToolStripButtonInteractive)
            ' The line's prompt is awaited: under load it can come after the wait below ends.
            Assert.True(AppFixture.Within(60, Function() _app.Prompts > prompts))
            _app.WaitForPrompt()
        Finally
            _app.Ui(Sub() uc.RemoveRemote("NoWinRM"))
        End Try
        ' The console wraps long lines: they are compared without line breaks and spaces.
        Dim sent As String = "Enter-PSSession -ComputerName nohost  -Authentication Default".Replace(" ", "")
        Dim shown As String = _app.ConsoleText.Replace(vbCrLf, "").Replace(" ", "")
        Assert.Contains(sent & "Enter-PSSession:", shown.Substring(shown.LastIndexOf(sent)))
        Assert.False(_app.Ui(Function() _app.App.PlusHost1.PSPlusHost.IsRunspacePushed))
        ' The line is sent once: one prompt follows it.
        Assert.Equal(prompts + 1, _app.Prompts)
    End Sub
End Class
