Imports System.Diagnostics
Imports System.Drawing

' File > Exit keeps the open tabs' per-document settings: a bookmark and a breakpoint set in a
' tab are back after Exit and a new start. Each start is a program of its own (a test runner in a
' process of its own, with a home folder of its own), and File > Exit must end its process.
Public Class PSEditorExitTests

    <Fact>
    Public Sub BookmarkAndBreakpointAreBackAfterExitAndRestart()
        Dim home As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(home)
        Try
            Assert.Equal("", RunScenario("SetsThemAndExits", home))
            Assert.Equal("", RunScenario("FindsThemAgain", home))
        Finally
            Directory.Delete(home, True)
        End Try
    End Sub

    ' Runs one step of PSEditorExitScenario (or of the class named) in a test runner of its own;
    ' returns "" when the step passed and the process ended, else what the runner printed. A run
    ' that the native graphics library crashes before its summary is run again once.
    Friend Shared Function RunScenario(ByVal stepName As String, ByVal home As String, Optional ByVal scenario As String = "PSEditorExitScenario") As String
        Dim output As String = ""
        For attempt As Integer = 1 To 2
            Dim psi = AppFixture.MonoInHome("xunit.console.exe PSP.Tests.dll -noshadow -method PSP.Tests." & scenario & "." & stepName, home)
            psi.EnvironmentVariables("PSP_EXIT_SCENARIO") = Path.Combine(home, "exit.ps1")
            Using p As Process = Process.Start(psi)
                Dim out = p.StandardOutput.ReadToEndAsync()
                Dim err = p.StandardError.ReadToEndAsync()
                If Not p.WaitForExit(240000) Then
                    p.Kill()
                    Return "the process did not end: " & stepName
                End If
                output = out.Result & err.Result
            End Using
            If output.Contains("=== TEST EXECUTION SUMMARY ===") Then Exit For
        Next
        If output.Contains("Total: 1, Errors: 0, Failed: 0, Skipped: 0") Then Return ""
        Return output
    End Function
End Class

''' <summary>
''' A fact that runs only in the program PSEditorExitTests (or SQLExplorerRestartTests) starts for it; in the shared run it is
''' skipped, as it ends the program.
''' </summary>
Public Class ExitScenarioFactAttribute
    Inherits FactAttribute

    Public Sub New()
        If Environment.GetEnvironmentVariable("PSP_EXIT_SCENARIO") Is Nothing Then Skip = "runs in a program of its own, started by PSEditorExitTests or SQLExplorerRestartTests"
    End Sub
End Class

' The two starts of PSEditorExitTests, each in a runner of its own.
<Collection("App")>
Public Class PSEditorExitScenario
    Private ReadOnly fx As AppFixture
    Private ReadOnly script As String = Environment.GetEnvironmentVariable("PSP_EXIT_SCENARIO")

    Public Sub New(ByVal fixture As AppFixture)
        fx = fixture
    End Sub

    ' A bookmark on the first line (editor menu), a breakpoint on the third (a click in the
    ' indicator margin), then File > Exit.
    <ExitScenarioFact>
    Public Sub SetsThemAndExits()
        Dim ed = fx.OpenScript(script, "$a = 1" & vbLf & "$b = 2" & vbLf & "$c = 3" & vbLf)
        fx.Ui(Sub()
                  ed.SyntaxEditorMain.Caret.Offset = 2
                  ed.ToolStripMenuItemToggleBookmark.PerformClick()
              End Sub)
        Dim margin = fx.Ui(Function() New Point(2, ed.SyntaxEditorMain.SelectedView.GetCharacterBounds(ed.SyntaxEditorMain.Document.Lines(2).StartOffset).Top + 2))
        fx.ClickAt(ed, MouseButtons.Left, margin)
        Assert.True(AppFixture.Within(20, Function() fx.Ui(Function() ed.SyntaxEditorMain.Document.Lines(2).SpanIndicators.Contains("Breakpoint"))))
        ' The next start comes without the library warning (its box unticked, as a user does).
        UserSettingValues.SetUserSettingBoolean(UserSettingValues.settingprops.ShowExecuteWarning, False)
        fx.Click(fx.App.ButtonItemExit)
        Assert.True(fx.Ended(60))
    End Sub

    ' After the new start the script opens with its bookmark and its breakpoint, which the
    ' session holds again.
    <ExitScenarioFact>
    Public Sub FindsThemAgain()
        fx.Ui(Sub() fx.App.OpenFile(script))
        Dim ed = fx.Ui(Function() fx.App.GetEditorForPath(script))
        Assert.True(fx.Ui(Function() ed.SyntaxEditorMain.Document.Lines(0).LineIndicators.Contains(ActiproSoftware.SyntaxEditor.BookmarkLineIndicator.DefaultName)))
        Assert.True(AppFixture.Within(20, Function() fx.Ui(Function() ed.SyntaxEditorMain.Document.Lines(2).SpanIndicators.Contains("Breakpoint"))))
        Assert.Contains("bpline=3", fx.TypeLine("Get-PSBreakpoint | ForEach-Object { 'bpline=' + $_.Line }"))
    End Sub
End Class
