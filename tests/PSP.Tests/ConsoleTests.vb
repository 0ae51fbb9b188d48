' The console jobs of the main window (jobs.md section 3), through the ribbon buttons and the
' console as the user reaches them.
Imports System.Linq
Imports System.Threading
Imports PSP.Components.PlusHost

<Collection("App")>
Public Class ConsoleTests
    Private ReadOnly _app As AppFixture

    Public Sub New(ByVal app As AppFixture)
        _app = app
    End Sub

    Private Shared Sub WaitFor(ByVal condition As Func(Of Boolean), ByVal seconds As Integer)
        Dim until As Date = Date.Now.AddSeconds(seconds)
        While Not condition() AndAlso Date.Now < until
            Thread.Sleep(100)
        End While
        Assert.True(condition())
    End Sub

    <Fact>
    Public Sub TabCompletesInlineWhenTheCompletionMenuIsOff()
        _app.Ui(Sub() _app.App.UseMenu1())
        Try
            Assert.False(_app.App.PlusHost1.UseIntellisense)
            Dim output As String = _app.TypeLine("Get-Dat" & vbTab)
            Assert.Contains("> Get-Date" & vbCrLf, _app.ConsoleText)
            Assert.Contains(Date.Now.ToString("yyyy"), output)
        Finally
            _app.Ui(Sub() _app.App.UseMenu3())
        End Try
        Assert.True(_app.App.PlusHost1.UseIntellisense)
    End Sub

    <Fact>
    Public Sub StopEndsTheRunningCommand()
        NativeAPI.Native.SendText("Start-Sleep 60; 'not' + ' stopped'" & vbCr)
        WaitFor(Function() main.EngineState = main.EngineStateMode.Busy, 10)
        Thread.Sleep(1000)
        Dim started As Date = Date.Now
        _app.Click(_app.App.ButtonItemStopExecution)
        WaitFor(Function() main.EngineState = main.EngineStateMode.InputLoop, 30)
        Assert.True(Date.Now - started < TimeSpan.FromSeconds(30))
        Assert.DoesNotContain("not stopped", _app.ConsoleText)
    End Sub

    <Fact>
    Public Sub ClearScreenThenRestoreTheSavedBuffer()
        _app.TypeLine("'kept' + 'text'")
        _app.Click(_app.App.ButtonItemSaveBuffer)
        _app.Click(_app.App.ButtonItemClearScreen)
        WaitFor(Function() Not _app.ConsoleText.Contains("kepttext"), 20)
        _app.Click(_app.App.ButtonItemRestoreBuffer)
        Assert.Contains("kepttext", _app.ConsoleText)
        _app.Click(_app.App.ButtonItemClearScreen)
        WaitFor(Function() Not _app.ConsoleText.Contains("kepttext"), 20)
    End Sub

    <Fact>
    Public Sub LoggedSessionGoesToTheFile()
        Dim log As String = Path.Combine(Path.GetTempPath, Guid.NewGuid.ToString & ".txt")
        _app.Ui(Sub() _app.App.LogSessionAPI(log))
        Try
            _app.TypeLine("'logged' + 'line'")
        Finally
            GlobalData.logfilename = ""
        End Try
        Assert.Contains("loggedline", File.ReadAllText(log))
    End Sub

    <Fact>
    Public Sub PreferenceButtonSetsTheVariable()
        _app.Click(_app.App.ButtonItemW4)
        WaitFor(Function() _app.TypeLine("$WarningPreference").StartsWith("SilentlyContinue"), 20)
        _app.Click(_app.App.ButtonItemW3)
        WaitFor(Function() _app.TypeLine("$WarningPreference").StartsWith("Continue"), 20)
    End Sub

    <Fact>
    Public Sub TypedLinesGoToTheHistory()
        _app.TypeLine("'history' + 'entry'")
        Assert.True(_app.Ui(Function() _app.App.UserControlCommandHistory.ListViewEx1.Items.Cast(Of ListViewItem).Any(Function(i) i.SubItems(1).Text = "'history' + 'entry'")))
    End Sub

    <Fact>
    Public Sub QuickEditButtonTogglesTheMode()
        Dim before As Boolean = _app.App.ct.QuickEditMode
        _app.Click(_app.App.ButtonItemQuickEdit)
        Assert.NotEqual(before, _app.App.ct.QuickEditMode)
        Assert.Equal(_app.App.ct.QuickEditMode, _app.App.ButtonItemQuickEdit.Checked)
        _app.Click(_app.App.ButtonItemQuickEdit)
        Assert.Equal(before, _app.App.ct.QuickEditMode)
    End Sub

    <Fact>
    Public Sub ScreenshotPutsTheConsoleTextOnTheClipboard()
        _app.TypeLine("'on the' + ' clipboard'")
        _app.Click(_app.App.ButtonItemScreenshot)
        Assert.Contains("on the clipboard", _app.Ui(Function() Clipboard.GetText()))
    End Sub

    ' Letters typed at the prompt are the console's, also those that are mnemonics of the ribbon
    ' (h Home, v View, c Collaborate, f the File button).
    <Fact>
    Public Sub TypedLettersReachTheConsole()
        _app.Click(_app.App.ButtonItemShowConsole)
        Assert.Contains(vbCrLf & "chess vivid check" & vbCrLf, _app.TypeLineKeys("echo ""chess vivid check"""))
    End Sub

    ' Ctrl+V pastes what another program copied, also after the program itself put text on the
    ' clipboard (here the Screenshot button).
    <Fact>
    Public Sub CtrlVPastesTextCopiedElsewhere()
        _app.Click(_app.App.ButtonItemShowConsole)
        _app.Click(_app.App.ButtonItemScreenshot)
        Using xclip = Diagnostics.Process.Start(New Diagnostics.ProcessStartInfo("xclip", "-selection clipboard") With {.UseShellExecute = False, .RedirectStandardInput = True})
            xclip.StandardInput.Write("'pasted' + '-elsewhere'")
            xclip.StandardInput.Close()
            xclip.WaitForExit()
        End Using
        _app.FocusKeys(_app.App.ct.p1)
        _app.PressKeys("ctrl+v")
        Assert.Contains(vbCrLf & "pasted-elsewhere" & vbCrLf, _app.TypeLineKeys(""))
    End Sub
End Class
