Imports System.Reflection
Imports System.Text.RegularExpressions
Imports System.Threading
Imports ActiproSoftware.SyntaxEditor

' The PowerShell editor's jobs that need the main window and the console host.
<Collection("App")>
Public Class PSEditorRunTests
    Implements IDisposable

    Private ReadOnly fx As AppFixture
    Private ReadOnly app As PSPlusApp
    Private ReadOnly dir As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))

    Public Sub New(ByVal fixture As AppFixture)
        fx = fixture
        app = fixture.App
        Directory.CreateDirectory(dir)
    End Sub

    ' Each test closes the editors it opened (a question about a run left in the debugger is answered).
    Public Sub Dispose() Implements IDisposable.Dispose
        Answering(DialogResult.OK, Sub()
                                       For Each d In app.BarMainApp.Items.OfType(Of DevComponents.DotNetBar.DockContainerItem).ToList()
                                           Dim ed = If(d.Control IsNot Nothing AndAlso d.Control.Controls.Count > 0, TryCast(d.Control.Controls(0), PSEditorControl), Nothing)
                                           If ed IsNot Nothing AndAlso ed.SyntaxEditorMain.Document.Filename.StartsWith(dir) Then
                                               ed.SyntaxEditorMain.Document.Modified = False
                                               app.BarMainApp.CloseDockTab(d)
                                           End If
                                       Next
                                   End Sub)
        For Each f In Directory.GetFiles(dir)
            File.SetAttributes(f, FileAttributes.Normal)
        Next
        Directory.Delete(dir, True)
    End Sub

    Private Function Open(name As String, text As String) As PSEditorControl
        Dim f = Path.Combine(dir, name)
        File.WriteAllText(f, text)
        fx.Ui(Sub() app.OpenFile(f))
        Return fx.Ui(Function() app.GetEditorForPath(f))
    End Function

    ' Runs act on the UI thread and answers the dialogs it opens (setting them up first);
    ' returns their captions.
    Private Function Answering(answer As DialogResult, act As Action, Optional fill As Action(Of Form) = Nothing) As List(Of String)
        Return fx.Ui(Function()
                         Dim captions As New List(Of String)
                         Dim t As New System.Windows.Forms.Timer With {.Interval = 50}
                         AddHandler t.Tick, Sub()
                                                For Each f In Application.OpenForms.Cast(Of Form).Where(Function(x) x.Modal).ToList()
                                                    captions.Add(f.Text)
                                                    If fill IsNot Nothing Then fill(f)
                                                    f.DialogResult = answer
                                                Next
                                            End Sub
                         t.Start()
                         act()
                         t.Stop()
                         Return captions
                     End Function)
    End Function

    Private Function Count(text As String, word As String) As Integer
        Return Regex.Matches(text, Regex.Escape(word)).Count
    End Function

    ' Runs act on the UI thread and waits until the console shows marker once more and the prompt
    ' is back; returns the console text.
    Private Function RunAndWait(act As Action, marker As String) As String
        Dim before = Count(fx.ConsoleText, marker)
        fx.Ui(act)
        Dim until = Date.Now.AddSeconds(30)
        Dim t = fx.ConsoleText
        While Date.Now < until AndAlso Not (Count(t, marker) > before AndAlso t.TrimEnd().EndsWith(">"))
            Thread.Sleep(200)
            t = fx.ConsoleText
        End While
        Return t
    End Function

    ' A key pressed in the editor, as an action for the UI thread.
    Private Shared Function Key(ed As PSEditorControl, k As Keys) As Action
        Return Sub() GetType(Control).GetMethod("OnKeyDown", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(ed.SyntaxEditorMain, {New KeyEventArgs(k)})
    End Function

    ' The editor is ready for the next run: Run offered, Stop not, text open for input, no debugger
    ' session left.
    Private Function Ready(ed As PSEditorControl) As Boolean
        Return fx.Ui(Function() ed.ButtonItemRun.Enabled AndAlso Not ed.ButtonItem6.Enabled AndAlso ed.SyntaxEditorMain.Enabled) AndAlso
            PSP.Components.PlusHost.main.debugState = PSP.Components.PlusHost.main.Enumdebugstate.inactive
    End Function

    Private Function WaitUntil(cond As Func(Of Boolean), Optional seconds As Integer = 20) As Boolean
        Dim until = Date.Now.AddSeconds(seconds)
        While Not cond()
            If Date.Now > until Then Return False
            Thread.Sleep(200)
        End While
        Return True
    End Function

    ' F5 runs the script, and again after an edit: after each run the editor is ready again. The
    ' Run selection menu runs the selection, up to the caret and from the caret: just that code.
    <Fact>
    Public Sub RunsAgainAfterAnEditAndRunsSelectionUpToAndFromTheCaret()
        Dim ed = Open("run.ps1", "Write-Output ('psed' + '-one')" & vbCrLf)
        Dim one = "psed-one", two = "psed-two"
        Dim c1 = Count(fx.ConsoleText, one), c2 = Count(fx.ConsoleText, two)
        Dim t = RunAndWait(Key(ed, Keys.F5), one)
        Assert.Equal({c1 + 1, c2}, {Count(t, one), Count(t, two)})
        Assert.True(Ready(ed))

        fx.Ui(Sub()
                  ed.SyntaxEditorMain.Caret.Offset = ed.SyntaxEditorMain.Document.Length
                  ed.SyntaxEditorMain.SelectedView.InsertText("Write-Output ('psed' + '-two')" & vbCrLf)
              End Sub)
        t = RunAndWait(Key(ed, Keys.F5), two)
        Assert.Equal({c1 + 2, c2 + 1}, {Count(t, one), Count(t, two)})
        Assert.True(Ready(ed))

        fx.Ui(Sub() ed.SyntaxEditorMain.SelectedView.Selection.SelectRange(31, 30))
        t = RunAndWait(Sub() ed.SelectionToolStripMenuItem.PerformClick(), two)
        Assert.Equal({c1 + 2, c2 + 2}, {Count(t, one), Count(t, two)})

        fx.Ui(Sub() ed.SyntaxEditorMain.Caret.Offset = 31)
        t = RunAndWait(Sub() ed.UpToHereToolStripMenuItem.PerformClick(), one)
        Assert.Equal({c1 + 3, c2 + 2}, {Count(t, one), Count(t, two)})

        fx.Ui(Sub() ed.SyntaxEditorMain.Caret.Offset = 31)
        t = RunAndWait(Sub() ed.FromHereToolStripMenuItem.PerformClick(), two)
        Assert.Equal({c1 + 3, c2 + 3}, {Count(t, one), Count(t, two)})
        Assert.True(Ready(ed))
    End Sub

    ' A run whose save fails (a folder has taken the file's place) says why and leaves the editor
    ' ready to run again.
    <Fact>
    Public Sub ARunWhoseSaveFailsSaysSoAndLeavesTheEditorReady()
        Dim ed = Open("gone.ps1", "1" & vbCrLf)
        Dim f = fx.Ui(Function() ed.SyntaxEditorMain.Document.Filename)
        fx.Ui(Sub() ed.SyntaxEditorMain.SelectedView.InsertText("2"))
        File.Delete(f)
        Directory.CreateDirectory(f)
        Assert.Equal({"Run Scripts"}, Answering(DialogResult.OK, Key(ed, Keys.F5)).ToArray())
        Assert.True(fx.Ui(Function() ed.ButtonItemRun.Enabled AndAlso ed.SyntaxEditorMain.Enabled))
    End Sub

    ' A click on the face of the ribbon's Run button runs the script; its arrow offers the run modes.
    <Fact>
    Public Sub AClickOnTheRunButtonRunsTheScript()
        Dim ed = Open("face.ps1", "Write-Output ('run' + '-face')" & vbCrLf)
        fx.Ui(Sub() AppFixture.Tool(ed.Execution.RibbonTabItem).PerformClick())
        Dim run = CType(AppFixture.Tool(ed.ButtonItemRun), ToolStripDropDownItem)
        Dim c = Count(fx.ConsoleText, "run-face")
        ' The face is the button's left part, the arrow its right edge.
        fx.ClickPointer(run.Owner, fx.Ui(Function() New Drawing.Rectangle(run.Bounds.X, run.Bounds.Y, run.Bounds.Width \ 2, run.Bounds.Height)))
        Assert.True(WaitUntil(Function() Count(fx.ConsoleText, "run-face") > c AndAlso Ready(ed)))
        fx.ClickPointer(run.Owner, fx.Ui(Function() New Drawing.Rectangle(run.Bounds.Right - 6, run.Bounds.Y, 4, run.Bounds.Height)))
        Assert.True(fx.Ui(Function() run.DropDown.Visible AndAlso run.DropDownItems.Count = 2))
        fx.Ui(Sub() run.HideDropDown())
    End Sub

    ' A line typed in the console leaves every open editor ready to run.
    <Fact>
    Public Sub AConsoleCommandLeavesTheEditorsReady()
        Dim ed = Open("idle.ps1", "1" & vbCrLf)
        Dim other = Open("idle2.ps1", "2" & vbCrLf)
        Assert.Contains("typed-line", fx.TypeLine("'typed' + '-line'"))
        Assert.True(Ready(ed))
        Assert.True(Ready(other))
    End Sub

    ' Stop ends a running script at once; the editor is ready again (Stop no longer offered) and
    ' the program goes on.
    <Fact>
    Public Sub StopEndsARunningScriptAndTheProgramGoesOn()
        Dim ed = Open("sleep.ps1", "Write-Output ('sleep' + '-start'); Start-Sleep 20; Write-Output ('sleep' + '-end')" & vbCrLf)
        Dim c = Count(fx.ConsoleText, "sleep-start")
        fx.Ui(Key(ed, Keys.F5))
        Assert.True(WaitUntil(Function() Count(fx.ConsoleText, "sleep-start") > c))
        Assert.True(fx.Ui(Function() ed.ButtonItem6.Enabled))
        fx.Click(ed.ButtonItem6)
        Assert.True(WaitUntil(Function() Ready(ed), 12))
        Assert.DoesNotContain("sleep-end", fx.ConsoleText)
        Assert.StartsWith("7" & vbCrLf, fx.TypeLine("3 + 4"))
    End Sub

    ' Run to here stops the script on the caret's line (not yet run); a line typed at the stop runs
    ' in the stopped script, which goes on with Continue; the breakpoint goes once it has served.
    <Fact>
    Public Sub RunToHereStopsOnTheCaretLine()
        Dim ed = Open("here.ps1", "$psedHere = 1" & vbCrLf & "$psedHere = 2" & vbCrLf & "Write-Output ('here' + '-end')" & vbCrLf)
        fx.Ui(Sub() ed.SyntaxEditorMain.Caret.Offset = 16)
        fx.Click(ed.ButtonItem25)
        Dim current = Function() ed.SyntaxEditorMain.Document.SpanIndicatorLayers("Current statement")
        Assert.True(WaitUntil(Function() fx.Ui(Function() current() IsNot Nothing AndAlso current().Count > 0)))
        Assert.Equal(1, fx.Ui(Function() ed.SyntaxEditorMain.Document.OffsetToPosition(current()(0).TextRange.StartOffset).Line))
        Assert.StartsWith("1" & vbCrLf, fx.TypeLine("$psedHere"))
        Assert.True(fx.Ui(Function() ed.ButtonItemContinue.Enabled AndAlso Not ed.ButtonItemRun.Enabled))
        Assert.Contains("here-end", RunAndWait(Sub() fx.Click(ed.ButtonItemContinue), "here-end"))
        Assert.StartsWith("0" & vbCrLf, fx.TypeLine("@(Get-PSBreakpoint).Count"))
    End Sub

    ' "Global" runs dot-source the script so its variables stay; "isolated" runs do not. Modules are imported.
    <Fact>
    Public Sub GlobalRunsKeepVariablesIsolatedRunsDoNot()
        Dim ed = Open("scope.ps1", "$psedScope = 'kept'; Write-Output ('scope' + '-ran')" & vbCrLf)
        fx.TypeLine("$psedScope = $null")
        fx.Click(ed.ButtonItem19)
        RunAndWait(Key(ed, Keys.F5), "scope-ran")
        Assert.Contains("[]", fx.TypeLine("""[$psedScope]"""))
        fx.Click(ed.ButtonItem10)
        Assert.True(UserSettingValues.GetUserSettingBoolean(UserSettingValues.settingprops.ScriptDotSource))
        RunAndWait(Key(ed, Keys.F5), "scope-ran")
        Assert.Contains("[kept]", fx.TypeLine("""[$psedScope]"""))

        Dim m = Open("PsedMod.psm1", "function Get-PsedMod { 'mod' + '-ok' }" & vbCrLf)
        RunAndWait(Key(m, Keys.F5), "Import-Module")
        Assert.Contains("mod-ok", fx.TypeLine("Get-PsedMod"))
    End Sub

    ' Arguments entered for the script are passed to each run until they are deleted.
    <Fact>
    Public Sub ArgumentsArePassedToTheScript()
        Dim ed = Open("args.ps1", "param($n) Write-Output ""psed-arg[$n]""" & vbCrLf)
        Assert.Equal({"Arguments"}, Answering(DialogResult.OK, Sub() fx.Click(ed.ButtonArgumentsNew),
                                              Sub(f) CType(f, FormInputBox).TextBoxInput.Text = "-n 42").ToArray())
        Assert.True(fx.Ui(Function() ed.ButtonArgumentsEdit.Enabled And ed.ButtonArgumentsDelete.Enabled And Not ed.ButtonArgumentsNew.Enabled))
        Dim t = RunAndWait(Key(ed, Keys.F5), "psed-arg[")
        Assert.EndsWith("psed-arg[42]", t.Substring(0, t.LastIndexOf("psed-arg[") + 12))
        fx.Click(ed.ButtonArgumentsDelete)
        t = RunAndWait(Key(ed, Keys.F5), "psed-arg[")
        Assert.Contains("psed-arg[]", t.Substring(t.LastIndexOf("psed-arg[")))
    End Sub

    ' After a run that fails, the failing line is marked in the script's editor.
    <Fact>
    Public Sub RunErrorMarksTheFailingLine()
        Dim ed = Open("fail.ps1", "Write-Output ('fail' + '-start')" & vbCrLf & "Get-Item -Path '/psed/no/such/file'" & vbCrLf)
        RunAndWait(Key(ed, Keys.F5), "fail-start")
        Assert.True(WaitUntil(Function() fx.Ui(Function() ed.ErrorLayer.Count > 0)))
        Assert.Equal(1, fx.Ui(Function() ed.SyntaxEditorMain.Document.OffsetToPosition(ed.ErrorLayer(0).TextRange.StartOffset).Line))
        Assert.Equal("Runtime Error", fx.Ui(Function() ed.ToolTip1.ToolTipTitle))
    End Sub

    ' F1 shows the help page of the word at the caret.
    <Fact>
    Public Sub F1ShowsHelpForTheWordAtTheCaret()
        Dim ed = Open("help.ps1", "Get-ChildItem -Path ." & vbCrLf)
        ' The help pages are written from the cache the program builds after its start.
        Assert.True(WaitUntil(Function() PSP.Components.PlusHost.main.isIsenseInitialized, 180))
        fx.Ui(Sub()
                  ed.SyntaxEditorMain.Caret.Offset = 3
                  ed.SyntaxEditorMain.Focus()
              End Sub)
        fx.Press(ed.SyntaxEditorMain, Keys.F1)
        Assert.True(fx.Ui(Function() app.helpform.Visible))
        Assert.Contains("Get-ChildItem", fx.Ui(Function() app.helpform.WebHelp1.TextBoxPlain.Text))
    End Sub

    ' Bookmarks: toggle, disable, move between them and clear, from the editor's menu.
    <Fact>
    Public Sub BookmarksToggleEnableNavigateAndClear()
        Dim ed = Open("bm.ps1", "$a = 1" & vbCrLf & "$b = 2" & vbCrLf & "$c = 3" & vbCrLf & "$d = 4" & vbCrLf)
        Dim lines = Function() fx.Ui(Function() ed.SyntaxEditorMain.Document.LineIndicators.Cast(Of LineIndicator).Where(Function(l) l.Name = "Bookmark").Select(Function(l) l.DocumentLineIndex).OrderBy(Function(i) i).ToArray())
        fx.Ui(Sub() ed.SyntaxEditorMain.Caret.Offset = 7)
        fx.Ui(Sub() ed.ToolStripMenuItemToggleBookmark.PerformClick())
        fx.Ui(Sub() ed.SyntaxEditorMain.Caret.Offset = 21)
        fx.Ui(Sub() ed.ToolStripMenuItemToggleBookmark.PerformClick())
        Assert.Equal({1, 3}, lines())
        Assert.Equal(2, fx.Ui(Function() app.UserControlBookmark1.DataGridViewXBookmark.Rows.Count))

        fx.Ui(Sub() ed.ToolStripMenuItemMovePrevBookmark.PerformClick())
        Assert.Equal(1, fx.Ui(Function() ed.SyntaxEditorMain.Caret.DocumentPosition.Line))
        fx.Ui(Sub() ed.ToolStripMenuItemMoveNextBookmark.PerformClick())
        Assert.Equal(3, fx.Ui(Function() ed.SyntaxEditorMain.Caret.DocumentPosition.Line))

        fx.Ui(Sub() ed.ToolStripMenuItemEnableBookmark.PerformClick())
        Assert.Equal("Disabled", fx.Ui(Function() app.UserControlBookmark1.DataGridViewXBookmark.Rows.Cast(Of DataGridViewRow).First(Function(r) CStr(r.Cells("Line").Value) = "4").Cells("EnabledState").ToolTipText))

        fx.Ui(Sub() ed.ToolStripMenuItemToggleBookmark.PerformClick())
        Assert.Equal({1}, lines())
        fx.Ui(Sub() ed.ToolStripMenuItemClearAllBookmarks.PerformClick())
        Assert.Empty(lines())
        Assert.Equal(0, fx.Ui(Function() app.UserControlBookmark1.DataGridViewXBookmark.Rows.Count))
    End Sub

    ' The bookmarks window lists the bookmarks, jumps to one on double-click, and disables and deletes the selected ones.
    <Fact>
    Public Sub BookmarksWindowListsJumpsDisablesAndDeletes()
        Dim ed = Open("bmw.ps1", "$a = 1" & vbCrLf & "$b = 2" & vbCrLf & "$c = 3" & vbCrLf)
        Dim grid = fx.Ui(Function() app.UserControlBookmark1.DataGridViewXBookmark)
        fx.Ui(Sub() ed.SyntaxEditorMain.Caret.Offset = 14)
        fx.Click(app.UserControlBookmark1.ButtonItemToogle)
        Assert.Equal(1, fx.Ui(Function() grid.Rows.Count))
        Assert.Equal({ed.SyntaxEditorMain.Document.Filename, "3"}, fx.Ui(Function() New String() {CStr(grid.Rows(0).Cells("Script").Value), CStr(grid.Rows(0).Cells("Line").Value)}))

        fx.Ui(Sub()
                  ed.SyntaxEditorMain.Caret.Offset = 0
                  grid.Rows(0).Selected = True
              End Sub)
        fx.Ui(Sub() GetType(Control).GetMethod("OnDoubleClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(grid, {EventArgs.Empty}))
        Assert.Equal(2, fx.Ui(Function() ed.SyntaxEditorMain.Caret.DocumentPosition.Line))

        fx.Ui(Sub() grid.Rows(0).Selected = True)
        fx.Click(app.UserControlBookmark1.ButtonItemEnable)
        Assert.False(fx.Ui(Function() CType(ed.SyntaxEditorMain.Document.Lines(2).LineIndicators(0), BookmarkLineIndicator).CanNavigateTo))

        fx.Ui(Sub() grid.Rows(0).Selected = True)
        fx.Click(app.UserControlBookmark1.ButtonItemDelete)
        Assert.False(fx.Ui(Function() ed.SyntaxEditorMain.Document.Lines(2).LineIndicators.Contains(BookmarkLineIndicator.DefaultName)))
        Assert.Equal(0, fx.Ui(Function() grid.Rows.Count))
    End Sub

    ' Typing into a read-only file asks for a source-control checkout; with no provider set up the
    ' edit is refused with a message.
    <Fact>
    Public Sub EditingAReadOnlyFileWithoutSourceControlIsRefused()
        Dim f = Path.Combine(dir, "locked.ps1")
        File.WriteAllText(f, "$a = 1" & vbCrLf)
        File.SetAttributes(f, FileAttributes.ReadOnly)
        fx.Ui(Sub() app.OpenFile(f))
        Dim ed = fx.Ui(Function() app.GetEditorForPath(f))
        Assert.Equal({"Editor"}, Answering(DialogResult.OK, Sub() ed.SyntaxEditorMain.SelectedView.InsertText("x")).ToArray())
        Assert.Equal("$a = 1" & vbLf, fx.Ui(Function() ed.SyntaxEditorMain.Document.Text))
    End Sub

    ' Signing with a certificate the store does not hold fails with a message and leaves the script as it was.
    <Fact>
    Public Sub SigningWithAMissingCertificateFailsWithAMessage()
        Dim ed = Open("sign.ps1", "Get-ChildItem" & vbCrLf)
        Dim f = ed.SyntaxEditorMain.Document.Filename
        GlobalVars.certSignature = "00FF00FF00FF00FF00FF00FF00FF00FF00FF00FF"
        Try
            Assert.Equal({"Code Signing"}, Answering(DialogResult.OK, Sub() fx.Click(ed.ButtonItemSignScript)).ToArray())
        Finally
            GlobalVars.certSignature = ""
        End Try
        Assert.Equal("Get-ChildItem" & vbLf, fx.Ui(Function() ed.SyntaxEditorMain.Document.Text))
        Assert.Equal(f, fx.Ui(Function() ed.SyntaxEditorMain.Document.Filename))
    End Sub

    ' Verify signature checks the script's own file, also where its name has an apostrophe.
    <Fact>
    Public Sub VerifyingTheSignatureTakesAScriptNameWithAnApostrophe()
        Dim ed = Open("o'neil.ps1", "Get-ChildItem" & vbCrLf)
        ' pwsh here has no Get-AuthenticodeSignature: a stand-in notes the file it is given.
        fx.TypeLine("function global:Get-AuthenticodeSignature($FilePath) { $global:verified = 'verified=' + $FilePath }")
        Try
            fx.Click(ed.ButtonItem27)
            Assert.Contains("verified=" & ed.SyntaxEditorMain.Document.Filename, fx.TypeLine("$verified"))
        Finally
            fx.TypeLine("Remove-Item function:Get-AuthenticodeSignature, variable:verified")
        End Try
    End Sub

    ' Toggle breakpoint sets a PowerShell breakpoint on the caret line and marks it; the run stops
    ' there with the line highlighted and listed in the call stack window, and Continue runs the
    ' script to its end.
    <Fact>
    Public Sub BreakpointStopsTheRunAndContinueFinishesIt()
        Dim ed = Open("bp.ps1", "$x = 1" & vbCrLf & "$y = 2" & vbCrLf & "Write-Output ('bp' + '-end')" & vbCrLf)
        If Not fx.Ui(Function() ed.ButtonItemDebug.Checked) Then fx.Click(ed.ButtonItemDebug)
        fx.Ui(Sub() ed.SyntaxEditorMain.Caret.Offset = 8)
        fx.Click(ed.ButtonItemNewBreakpoints)
        Assert.Contains("bpline=2", fx.TypeLine("Get-PSBreakpoint | ForEach-Object { 'bpline=' + $_.Line }"))
        Assert.True(WaitUntil(Function() fx.Ui(Function() ed.SyntaxEditorMain.Document.Lines(1).SpanIndicators.Contains("Breakpoint"))))

        fx.Ui(Sub() ed.AllToolStripMenuItem.PerformClick())
        Assert.True(WaitUntil(Function() PSP.Components.PlusHost.main.debugState = PSP.Components.PlusHost.main.Enumdebugstate.suspended))
        Assert.True(WaitUntil(Function() fx.Ui(Function() ed.SyntaxEditorMain.Document.SpanIndicatorLayers("Current statement") IsNot Nothing AndAlso ed.SyntaxEditorMain.Document.SpanIndicatorLayers("Current statement").OverlapsWith(ed.SyntaxEditorMain.Document.Lines(1).TextRange))))
        ' The call stack window shows the stopped script and line.
        Dim frame As String = fx.Ui(Function() app.UserControlCallStack1.lstCallStackResults.Items(0).Text)
        Assert.StartsWith(ed.SyntaxEditorMain.Document.Filename, frame)
        Assert.EndsWith(" Line 2", frame)
        Dim t = RunAndWait(Sub() fx.Click(ed.ButtonItemContinue), "bp-end")
        Assert.Contains("bp-end", t)
        fx.TypeLine("Get-PSBreakpoint | Remove-PSBreakpoint")
    End Sub

    ' The breakpoints window lists the breakpoints set in the editor and removes the selected ones.
    <Fact>
    Public Sub BreakpointsWindowListsAndRemovesBreakpoints()
        Dim ed = Open("bpw.ps1", "$x = 1" & vbCrLf & "$y = 2" & vbCrLf)
        Dim grid = fx.Ui(Function() app.UserControlBreakpoint1.DataGridViewXBreakpoint)
        If Not fx.Ui(Function() ed.ButtonItemDebug.Checked) Then fx.Click(ed.ButtonItemDebug)
        fx.Ui(Sub() ed.SyntaxEditorMain.Caret.Offset = 8)
        fx.Click(ed.ButtonItemNewBreakpoints)
        Assert.True(WaitUntil(Function() fx.Ui(Function() grid.Rows.Count) = 1))
        Assert.Equal({ed.SyntaxEditorMain.Document.Filename, "2"}, fx.Ui(Function() New String() {CStr(grid.Rows(0).Cells("Script").Value), CStr(grid.Rows(0).Cells("Line").Value)}))
        fx.Ui(Sub() grid.Rows(0).Selected = True)
        fx.Click(app.UserControlBreakpoint1.ButtonItemRemoveSelected)
        Assert.True(WaitUntil(Function() fx.Ui(Function() grid.Rows.Count) = 0))
        Assert.DoesNotContain("bpline", fx.TypeLine("Get-PSBreakpoint | ForEach-Object { 'bpline=' + $_.Line }"))
        Assert.False(fx.Ui(Function() ed.SyntaxEditorMain.Document.Lines(1).SpanIndicators.Contains("Breakpoint")))
    End Sub

    ' The breakpoints window's Add sets a line breakpoint on the script named, also where its path has a space.
    <Fact>
    Public Sub AddedLineBreakpointTakesAScriptPathWithASpace()
        Dim script = Path.Combine(dir, "my script.ps1")
        File.WriteAllText(script, "$x = 1" & vbCrLf & "$y = 2" & vbCrLf)
        Try
            fx.Ui(Function() RemoteTests.Answer(Sub() fx.Click(app.UserControlBreakpoint1.ButtonItemAdd),
                                                Sub(f)
                                                    Dim d = CType(f, dlgBreakpoint)
                                                    d.TextBoxXScript.Text = script
                                                    d.TextBoxXLine.Text = "2"
                                                    d.OK_Button.PerformClick()
                                                End Sub))
            Assert.Contains("bpline=2", fx.TypeLine("Get-PSBreakpoint | ForEach-Object { 'bpline=' + $_.Line }"))
        Finally
            fx.TypeLine("Get-PSBreakpoint | Remove-PSBreakpoint")
        End Try
    End Sub

    ' Typing "." after a variable lists the members of its value, none of them selected yet; Enter
    ' then closes the list unused and breaks the line.
    <Fact>
    Public Sub TypingADotListsTheMembersAndEnterWithoutASelectionClosesThem()
        Dim ed = Open("complete.ps1", "$host")
        fx.Ui(Sub()
                  ed.SyntaxEditorMain.Caret.Offset = 5
                  GetType(Control).GetMethod("OnKeyPress", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(ed.SyntaxEditorMain, {New KeyPressEventArgs("."c)})
              End Sub)
        Dim ml = ed.SyntaxEditorMain.IntelliPrompt.MemberList
        Dim names = fx.Ui(Function()
                              Dim l As New List(Of String)
                              For i = 0 To ml.Count - 1
                                  l.Add(ml(i).Text)
                              Next
                              Return l
                          End Function)
        Assert.Contains("Version", names)
        Assert.True(fx.Ui(Function() ml.Visible AndAlso ml.SelectedItem Is Nothing))
        fx.Ui(Key(ed, Keys.Enter))
        ' Going back to the console hands the engine back to it.
        fx.Ui(Sub() GetType(PSPlusApp).GetMethod("ConsoleControl1_onEnter", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(app, Nothing))
        Assert.False(fx.Ui(Function() ml.Visible))
        Assert.Equal("$host." & vbLf, fx.Ui(Function() ed.SyntaxEditorMain.Document.Text))
    End Sub
End Class
