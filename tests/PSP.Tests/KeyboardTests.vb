' Keys typed into the main window as a keyboard gives them: the editors keep their
' letters, their shortcuts act whichever ribbon tab is shown, and the ribbon's letters act only
' with Alt.
Imports System.Linq
Imports System.Threading

<Collection("App")>
Public Class KeyboardTests
    Implements IDisposable

    Private ReadOnly fx As AppFixture
    Private ReadOnly app As PSPlusApp
    Private ReadOnly dir As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))

    Public Sub New(ByVal fixture As AppFixture)
        fx = fixture
        app = fixture.App
        Directory.CreateDirectory(dir)
    End Sub

    ' Each test closes the editors it opened and shows the Home tab again.
    Public Sub Dispose() Implements IDisposable.Dispose
        fx.Ui(Sub()
                  For Each d In app.BarMainApp.Items.OfType(Of DevComponents.DotNetBar.DockContainerItem).ToList()
                      Dim ed = If(d.Control IsNot Nothing AndAlso d.Control.Controls.Count > 0, TryCast(d.Control.Controls(0), PSEditorControl), Nothing)
                      If ed IsNot Nothing AndAlso ed.SyntaxEditorMain.Document.Filename.StartsWith(dir) Then
                          ed.SyntaxEditorMain.Document.Modified = False
                          app.BarMainApp.CloseDockTab(d)
                      End If
                  Next
                  app.RibbonControlPSP.SelectedRibbonTabItem = app.RibbonTabItemHome
              End Sub)
        Directory.Delete(dir, True)
    End Sub

    ' Opens the file in a PowerShell editor and gives the editor the focus.
    Private Function Open(name As String, text As String) As PSEditorControl
        Dim f = Path.Combine(dir, name)
        File.WriteAllText(f, text)
        fx.Ui(Sub() app.OpenFile(f))
        Dim ed = fx.Ui(Function() app.GetEditorForPath(f))
        fx.FocusKeys(ed.SyntaxEditorMain)
        Return ed
    End Function

    Private Shared Function WaitUntil(cond As Func(Of Boolean), Optional seconds As Integer = 20) As Boolean
        Dim until = Date.Now.AddSeconds(seconds)
        While Not cond()
            If Date.Now > until Then Return False
            Thread.Sleep(200)
        End While
        Return True
    End Function

    ' Typed text stays as typed, letters that are mnemonics of the ribbon and of the editor's own
    ' tab included; Ctrl+S saves it.
    <Fact>
    Public Sub TypedTextStaysInTheEditorAndCtrlSSavesIt()
        Dim ed = Open("typed.ps1", "")
        Dim typed = "# have a vivid check: Select-Object -First 1"
        fx.TypeKeys(typed)
        Assert.Equal(typed, fx.Ui(Function() ed.SyntaxEditorMain.Document.Text))
        fx.PressKeys("ctrl+s")
        Assert.True(WaitUntil(Function() File.ReadAllText(Path.Combine(dir, "typed.ps1")).Contains(typed)))
    End Sub

    ' Ctrl+V pastes into the editor what another program copied, also after the program itself
    ' put text on the clipboard (here Ctrl+C in the editor).
    <Fact>
    Public Sub CtrlVPastesTextCopiedElsewhere()
        Dim ed = Open("pasted.ps1", "# ")
        fx.PressKeys("ctrl+a")
        fx.PressKeys("ctrl+c")
        Using xclip = Process.Start(New ProcessStartInfo("xclip", "-selection clipboard") With {.UseShellExecute = False, .RedirectStandardInput = True})
            xclip.StandardInput.Write("from outside")
            xclip.StandardInput.Close()
            xclip.WaitForExit()
        End Using
        fx.PressKeys("End")
        fx.PressKeys("ctrl+v")
        Assert.Equal("# from outside", fx.Ui(Function() ed.SyntaxEditorMain.Document.Text))
    End Sub

    ' F9 toggles a breakpoint on the caret's line also while another ribbon tab than the editor's
    ' Execution tab is shown.
    <Fact>
    Public Sub F9TogglesABreakpointWhicheverTabIsShown()
        Dim ed = Open("keys.ps1", "$x = 1" & vbCrLf & "$y = 2" & vbCrLf)
        fx.Ui(Sub()
                  app.RibbonControlPSP.SelectedRibbonTabItem = app.RibbonTabItemHome
                  ed.SyntaxEditorMain.Caret.Offset = 8
              End Sub)
        Dim marked = Function() fx.Ui(Function() ed.SyntaxEditorMain.Document.Lines(1).SpanIndicators.Contains("Breakpoint"))
        fx.PressKeys("F9")
        Assert.True(WaitUntil(marked))
        fx.PressKeys("F9")
        Assert.True(WaitUntil(Function() Not marked()))
    End Sub

    ' A letter that is a ribbon tab's mnemonic selects the tab only with Alt.
    <Fact>
    Public Sub RibbonLettersActOnlyWithAlt()
        fx.Ui(Sub() app.RibbonControlPSP.SelectedRibbonTabItem = app.RibbonTabItemHome)
        fx.FocusKeys(app.RibbonControlPSP)
        Assert.True(fx.Ui(Function() app.RibbonControlPSP.Focused))
        fx.TypeKeys("v")
        Assert.Same(app.RibbonTabItemHome, fx.Ui(Function() app.RibbonControlPSP.SelectedRibbonTabItem))
        fx.PressKeys("alt+v")
        Assert.Same(app.RibbonTabItemView, fx.Ui(Function() app.RibbonControlPSP.SelectedRibbonTabItem))
        fx.PressKeys("Escape")
    End Sub

    ' A Space in the completion list that "$" opens is typed: "$v" stays, though entries start
    ' with it. (The list took the engine for the editor: an Enter in the console hands it back.)
    <Fact>
    Public Sub ASpaceInTheEditorsCompletionListIsTyped()
        Dim ed = Open("space.ps1", "")
        Try
            fx.TypeKeys("$")
            Assert.True(WaitUntil(Function() fx.Ui(Function() ed.SyntaxEditorMain.IntelliPrompt.MemberList.Visible), 60))
            fx.TypeKeys("v = 1")
            Assert.Equal("$v = 1", fx.Ui(Function() ed.SyntaxEditorMain.Document.Text))
        Finally
            fx.TypeLineKeys("")
        End Try
    End Sub
End Class
