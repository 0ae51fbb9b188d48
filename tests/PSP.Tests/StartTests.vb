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
End Class
