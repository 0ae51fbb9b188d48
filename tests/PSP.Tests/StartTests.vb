' The start (issue 13): the main window runs with its console, and lines typed there run through
' the program's own host (PlusHost, PSPlusHost, PlusHostUserInterface) and the engine.
<Collection("App")>
Public Class StartTests
    Private ReadOnly _app As AppFixture

    Public Sub New(ByVal app As AppFixture)
        _app = app
    End Sub

    <Fact>
    Public Sub TypedLinesRunAndPrintInTheConsole()
        _app.Click(_app.App.ButtonItemShowConsole)
        Assert.True(_app.Ui(Function() _app.App.RibbonControlPSP.Visible AndAlso _app.App.ct.Visible AndAlso _app.App.SystemExplorer.Visible))
        Assert.Contains(Date.Now.ToString("yyyy"), _app.TypeLine("Get-Date"))
        _app.TypeLine("$x = 21")
        Assert.StartsWith("42" & vbCrLf, _app.TypeLine("$x * 2"))
        Assert.Contains("not recognized", _app.TypeLine("Get-Dat"))
    End Sub

    ' Job: build the completion and help cache at the first start: the build ends (WMI cannot be
    ' queried here, so there are no WMI namespaces), saves the cache and clears the rebuild flag,
    ' so that the next start does not build it again.
    <Fact>
    Public Sub FirstStartBuildsAndSavesTheCompletionCache()
        Dim until As Date = Date.Now.AddSeconds(300)
        While Not PSP.Components.PlusHost.main.isIsenseInitialized AndAlso Date.Now < until
            Threading.Thread.Sleep(500)
        End While
        Assert.True(PSP.Components.PlusHost.main.isIsenseInitialized)
        ' The flag is cleared right after the cache is saved (a later test may delete the caches).
        Assert.False(PSP.UserSettingValues.GetUserSettingBoolean(PSP.UserSettingValues.settingprops.DoBuildCache))
    End Sub
End Class
