' The console jobs of the main window (jobs.md section 3), through the ribbon buttons and the
' console as the user reaches them.
Imports System.Linq
Imports System.Reflection
Imports System.Text.RegularExpressions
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

    ' The stored completion mode is applied when the Options dialog (ribbon Options) closes: mode 0
    ' turns the completion list off and Tab completes inline; mode 2 turns IntelliSense on again.
    <Fact>
    Public Sub TabCompletesInlineWhenTheCompletionMenuIsOff()
        Dim applyMode = Sub(mode As Integer)
                            UserSettingValues.SetUserSettingNumeric(UserSettingValues.settingprops.IntellisenseMode, mode)
                            _app.Answering(Sub() _app.Click(_app.App.ButtonItemOptions), Sub(f) f.Close())
                        End Sub
        applyMode(0)
        Try
            Assert.False(_app.App.PlusHost1.UseIntellisense)
            Dim output As String = _app.TypeLine("Get-Dat" & vbTab)
            Assert.Contains("> Get-Date" & vbCrLf, _app.ConsoleText)
            Assert.Contains(Date.Now.ToString("yyyy"), output)
            ' Invoke-Command (the engine's remoting stands in front of the cmdlet) completes by its name.
            Assert.Contains("invoked", _app.TypeLine("Invoke-Com" & vbTab & " { 'inv' + 'oked' }"))
            Assert.Contains("> Invoke-Command { ", _app.ConsoleText)
        Finally
            applyMode(2)
        End Try
        Assert.True(_app.App.PlusHost1.UseIntellisense)
    End Sub

    ' Add Fonts lists the fixed-pitch fonts with the first chosen; Install adds it to the console's
    ' fonts (HKLM ...\Console\TrueTypeFont, a key Windows has); opened again, its button (now
    ' Uninstall) takes it off again.
    <Fact>
    Public Sub AddFontsInstallsAndUninstallsAConsoleFont()
        Const fonts As String = "SOFTWARE\Microsoft\Windows NT\CurrentVersion\Console\TrueTypeFont"
        Microsoft.Win32.Registry.LocalMachine.CreateSubKey(fonts).Close()
        Dim font As String = Nothing
        Dim install = Sub() _app.Answering(Sub() _app.Click(_app.App.ButtonItemAddfonts),
                                           Sub(f)
                                               Dim dlg = CType(f, dlgAddFonts)
                                               font = dlg.ListView1.SelectedItems(0).Text
                                               dlg.Button1.PerformClick()
                                           End Sub)
        ' The names of the console's fonts' values that name the font (the key is read anew: the
        ' program's Close of its own handle drops Mono's handle of the key).
        Dim listed = Function()
                         Using key = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(fonts, True)
                             Return key.GetValueNames().Where(Function(n) CStr(key.GetValue(n)) = font).ToList()
                         End Using
                     End Function
        Try
            install()
            Assert.Single(listed())
            install()
            Assert.Empty(listed())
        Finally
            Using key = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(fonts, True)
                For Each n In key.GetValueNames().Where(Function(v) CStr(key.GetValue(v)) = font).ToList()
                    key.DeleteValue(n)
                Next
            End Using
        End Try
    End Sub

    ' Snap-ins lists the registered snap-ins; pwsh registers none, and the program says so.
    <Fact>
    Public Sub SnapInsSaysWhenNoneAreRegistered()
        Dim seen = _app.Answering(Sub() _app.Click(_app.App.ButtonItemSnapIns), Sub(f) f.DialogResult = DialogResult.OK)
        Assert.Contains(seen, Function(t) t.StartsWith("No additional Snap-Ins found|"))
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

    ' An open PowerShell editor takes a console line as a run without the debugger: Stop still ends it.
    <Fact>
    Public Sub StopEndsTheRunningCommandWithAScriptOpen()
        Dim file As String = Path.Combine(Path.GetTempPath, Guid.NewGuid.ToString & ".ps1")
        _app.OpenScript(file, "'open'")
        Try
            StopEndsTheRunningCommand()
        Finally
            _app.CloseScripts(file)
        End Try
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

    ' Log Session asks for the file and logs the console to it; a second click turns it off.
    <Fact>
    Public Sub LoggedSessionGoesToTheFile()
        Dim log As String = Path.Combine(Path.GetTempPath, Guid.NewGuid.ToString & ".txt")
        _app.Answering(Sub() _app.Click(_app.App.ButtonItemLogSession), DocumentsTests.FileName(log))
        Try
            _app.TypeLine("'logged' + 'line'")
        Finally
            _app.Answering(Sub() _app.Click(_app.App.ButtonItemLogSession), Sub(f) f.DialogResult = DialogResult.OK)
        End Try
        _app.TypeLine("'not' + 'logged'")
        Assert.Contains("loggedline", File.ReadAllText(log))
        Assert.DoesNotContain("notlogged", File.ReadAllText(log))
        File.Delete(log)
    End Sub

    <Fact>
    Public Sub PreferenceButtonSetsTheVariable()
        _app.Click(_app.App.ButtonItemW4)
        WaitFor(Function() _app.TypeLine("$WarningPreference").StartsWith("SilentlyContinue"), 20)
        _app.Click(_app.App.ButtonItemW3)
        WaitFor(Function() _app.TypeLine("$WarningPreference").StartsWith("Continue"), 20)
    End Sub

    ' Typed lines are listed in the History window; from a row's menu Execute runs it again, Load
    ' in Editor opens it in an editor, and Remove hides it for good.
    <Fact>
    Public Sub TypedLinesGoToTheHistoryAndRunLoadOrGoFromThere()
        Dim h As TranscriptControl = _app.App.UserControlCommandHistory
        Dim restore = _app.ShowToolWindow(h)
        Dim choose = Sub(line As String, item As ToolStripMenuItem) _app.Ui(Sub()
                                                                                 h.ListViewEx1.Focus()
                                                                                 h.ListViewEx1.SelectedItems.Clear()
                                                                                 Dim row = h.ListViewEx1.Items.Cast(Of ListViewItem).Last(Function(i) i.SubItems(1).Text = line)
                                                                                 row.Selected = True
                                                                                 row.Focused = True
                                                                                 item.PerformClick()
                                                                             End Sub)
        Try
            ' History ids no longer start at the first row.
            _app.TypeLine("'before' + 'clearing'")
            _app.TypeLine("Clear-History")
            _app.TypeLine("'history' + 'entry'")
            _app.TypeLine("'removed' + 'entry'")
            Assert.True(HistoryListed("'history' + 'entry'"))
            Dim runs As Integer = Regex.Matches(_app.ConsoleText, "historyentry").Count
            choose("'history' + 'entry'", h.ExecuteToolStripMenuItem)
            _app.WaitForPrompt()
            Assert.Equal(runs + 1, Regex.Matches(_app.ConsoleText, "historyentry").Count)

            choose("'history' + 'entry'", h.LoadInEditorToolStripMenuItem)
            Dim ed As UserControlEditorBase = _app.Ui(Function() _app.App._ActiveEditor)
            Assert.Contains("'history' + 'entry'", _app.Ui(Function() ed.SyntaxEditorMain.Document.Text))
            _app.CloseEditor(ed)

            choose("'removed' + 'entry'", h.RemoveToolStripMenuItem)
            _app.TypeLine("'next' + 'line'")
            Assert.True(HistoryListed("'next' + 'line'"))
            Assert.False(HistoryListed("'removed' + 'entry'"))
        Finally
            _app.Click(_app.App.ButtonItemShowConsole)
            restore()
        End Try
    End Sub

    ' F11 at the prompt opens the snippet menu; the snippet chosen there is typed at the prompt.
    <Fact>
    Public Sub F11InsertsTheChosenSnippetAtThePrompt()
        _app.WaitForPrompt()
        _app.SendKeyTo(_app.App.ct.p1, Keys.F11)
        ' The menu is shown by the snippet selector, on a thread of its own.
        Dim item As ToolStripMenuItem = Nothing
        WaitFor(Function()
                    For Each w As WeakReference In CType(GetType(ToolStripManager).GetField("toolstrips", BindingFlags.Static Or BindingFlags.NonPublic).GetValue(Nothing), IEnumerable).Cast(Of WeakReference).ToArray()
                        Dim menu = TryCast(w.Target, ContextMenuStrip)
                        If menu IsNot Nothing AndAlso menu.Visible Then item = If(item, FindItem(menu.Items, "processes"))
                    Next
                    Return item IsNot Nothing
                End Function, 20)
        item.Owner.Invoke(New MethodInvoker(Sub() item.PerformClick()))
        WaitFor(Function() _app.ConsoleText.Replace(vbCrLf, "").Contains("> Get-Process | Sort-Object WorkingSet -Descending | Select-Object -First 10"), 20)
        Assert.Contains("ProcessName", _app.TypeLine(""))
    End Sub

    Private Shared Function FindItem(ByVal items As ToolStripItemCollection, ByVal text As String) As ToolStripMenuItem
        For Each i As ToolStripMenuItem In items.OfType(Of ToolStripMenuItem)()
            If i.Text = text Then Return i
            Dim found = FindItem(i.DropDownItems, text)
            If found IsNot Nothing Then Return found
        Next
        Return Nothing
    End Function

    ' Console Settings opens the font dialog; the size chosen there is the console's.
    <Fact>
    Public Sub ConsoleSettingsSetTheChosenFontSize()
        Dim size As Integer = _app.App.ct.GetFontSize
        Dim chosen As String = If(size = 14, "12", "14")
        Try
            _app.Answering(Sub() _app.Click(_app.App.ButtonItemConsoleSetting),
                           Sub(f)
                               AppFixture.AllControls(f).OfType(Of ListBox).First(Function(l) l.Items.Contains(chosen)).SelectedItem = chosen
                               AppFixture.AllControls(f).OfType(Of Button).First(Function(b) b.Text = "OK").PerformClick()
                           End Sub)
            Assert.Equal(CInt(chosen), _app.App.ct.GetFontSize)
            Assert.True(_app.App.ButtonItemConsoleSetting.Enabled)
        Finally
            _app.TypeLine("$psplus.Console.FontSize = " & size)
        End Try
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

    <Fact>
    Public Sub VariablesWindowListsTheSessionsVariablesAndFiltersThem()
        Dim shown As Boolean = _app.App.ButtonItemVariablesView.Checked
        If Not shown Then _app.Click(_app.App.ButtonItemVariablesView)
        Try
            _app.TypeLine("$alpha = 1; $beta = 'two'")
            WaitFor(Function() ShownVariables().Contains("alpha") AndAlso ShownVariables().Contains("beta"), 20)
            _app.Ui(Sub() _app.App.UserControlVar.inpRegEx.Text = "^al")
            Assert.Contains("alpha", ShownVariables())
            Assert.DoesNotContain("beta", ShownVariables())
        Finally
            _app.Ui(Sub() _app.App.UserControlVar.inpRegEx.Text = "")
            If Not shown Then _app.Click(_app.App.ButtonItemVariablesView)
        End Try
    End Sub

    ' A Shift+double-click on the variable selected in the Variables window puts $name at the prompt.
    <Fact>
    Public Sub ShiftDoubleClickOnAVariablePutsItAtThePrompt()
        Dim restore = _app.ShowToolWindow(_app.App.UserControlVar)
        Try
            _app.TypeLine("$alpha = 1")
            _app.Ui(Sub() _app.App.UserControlVar.inpRegEx.Text = "^alpha$")
            WaitFor(Function() ShownVariables().SequenceEqual({"alpha"}), 20)
            Dim view As Control = _app.Ui(Function() _app.App.UserControlVar.PsObjectGrid1.GetGrid().Controls.Cast(Of Control).SelectMany(Function(c) c.Controls.Cast(Of Control)).First(Function(c) c.GetType().Name = "PropertyGridView"))
            _app.ClickPointer(view, New Drawing.Rectangle(20, 0, 40, 16), 2, "shift")
            WaitFor(Function() _app.ConsoleText.TrimEnd().EndsWith("> $alpha"), 10)
        Finally
            _app.FocusKeys(_app.App.ct.p1)
            _app.PressKeys("Escape")
            _app.Ui(Sub() _app.App.UserControlVar.inpRegEx.Text = "")
            restore()
        End Try
    End Sub

    ''' <summary>
    ''' The variable names the Variables window's grid shows (under its categories, if shown).
    ''' </summary>
    Private Function ShownVariables() As List(Of String)
        Return _app.Ui(Function()
                           Dim names As New List(Of String)
                           Dim item As GridItem = _app.App.UserControlVar.PsObjectGrid1.GetGrid().SelectedGridItem
                           If item Is Nothing Then Return names
                           While item.Parent IsNot Nothing
                               item = item.Parent
                           End While
                           For Each i As GridItem In item.GridItems
                               If i.GridItemType = GridItemType.Category Then
                                   names.AddRange(i.GridItems.Cast(Of GridItem).Select(Function(c) c.Label))
                               Else
                                   names.Add(i.Label)
                               End If
                           Next
                           Return names
                       End Function)
    End Function

    ''' <summary>
    ''' The entries the console's completion list shows: rows inside the list, not covered by a
    ''' scroll bar.
    ''' </summary>
    Private Function ShownEntries(ByVal list As contextmenuContainer) As List(Of String)
        Return _app.Ui(Function()
                           Dim lv As ListView = list.ListView1
                           Dim bars = lv.Controls.OfType(Of ScrollBar).Where(Function(b) b.Visible).ToList()
                           Return lv.Items.Cast(Of ListViewItem).Where(Function(i) lv.ClientRectangle.Contains(i.Bounds) AndAlso Not bars.Any(Function(b) b.Bounds.IntersectsWith(i.Bounds))).Select(Function(i) i.Text).ToList()
                       End Function)
    End Function

    <Fact>
    Public Sub TabListsTheCompletionsOfAWord()
        Dim list As contextmenuContainer = _app.TypeForCompletionList("Get-Dat" & vbTab)
        Assert.Contains("Get-Date", ShownEntries(list))
        _app.Ui(Sub() list.DialogResult = DialogResult.OK)
        Assert.Contains(Date.Now.ToString("yyyy"), _app.TypeLine(""))
        Assert.Contains("> Get-Date" & vbCrLf, _app.ConsoleText)
    End Sub

    <Fact>
    Public Sub TabCompletionWorksAfterAConsoleFontChange()
        Dim size As Integer = _app.App.ct.GetFontSize
        _app.TypeLine("$psplus.Console.FontSize = 16")
        Try
            Dim list As contextmenuContainer = _app.TypeForCompletionList("$ErrorA" & vbTab)
            Thread.Sleep(500)
            Assert.Contains("$ErrorActionPreference", ShownEntries(list))
            _app.Ui(Sub() list.DialogResult = DialogResult.OK)
            Assert.Contains("Continue", _app.TypeLine("").Split({vbCrLf}, StringSplitOptions.None))
        Finally
            _app.TypeLine("$psplus.Console.FontSize = " & size)
        End Try
    End Sub

    <Fact>
    Public Sub FormattedTablesComeWithoutEscapeCodes()
        Dim output As String = _app.TypeLine("Get-Process | Select-Object -First 2")
        Assert.Contains("ProcessName", output)
        Assert.DoesNotContain(ChrW(27).ToString, output)
    End Sub

    <Fact>
    Public Sub ConsoleTakesInputAfterAnEditorHeldTheHost()
        Assert.True(_app.Ui(Function() _app.App.AcquireHost()))
        Assert.Equal(main.EngineStateMode.MultiLoop, main.EngineState)
        ' (Not TypeLine: that waits for the input loop, which the held host is not in.)
        Dim n As Integer = _app.Prompts
        NativeAPI.Native.SendText("'typed' + 'after'" & vbCr)
        WaitFor(Function() _app.Prompts > n, 20)
        Assert.Contains(vbCrLf & "typedafter" & vbCrLf, _app.ConsoleText)
    End Sub

    <Fact>
    Public Sub NativeProgramsReadTheLinesTypedInTheConsole()
        Assert.Contains("got a typed line", _app.TypeLine("sh -c 'read x; echo got $x'" & vbCr & "a typed line", 30))
    End Sub

    <Fact>
    Public Sub EditFileAsksForANewFileAndOpensAnExistingOne()
        Dim dir As String = Path.Combine(Path.GetTempPath, Guid.NewGuid.ToString)
        Directory.CreateDirectory(dir)
        Dim existing As String = Path.Combine(dir, "EXISTING.ps1")
        File.WriteAllText(existing, "'existing'")
        Dim created As String = Path.Combine(dir, "NEW.ps1")
        Try
            _app.TypeLineAnswering("edit-file '" & created & "'", "Create New File", DialogResult.Yes)
            Assert.True(File.Exists(created))
            Assert.True(_app.Ui(Function() _app.App.CheckIfFileOpen(created) > -1))
            _app.TypeLine("edit-file '" & existing & "'")
            Assert.True(_app.Ui(Function() _app.App.CheckIfFileOpen(existing) > -1))
        Finally
            For Each p As String In {created, existing}
                _app.Ui(Sub()
                            Dim i As Integer = _app.App.CheckIfFileOpen(p)
                            If i > -1 Then _app.App.BarMainApp.CloseDockTab(CType(_app.App.BarMainApp.Items(i), DevComponents.DotNetBar.DockContainerItem))
                        End Sub)
            Next
            _app.Click(_app.App.ButtonItemShowConsole)
            Directory.Delete(dir, True)
        End Try
    End Sub

    <Fact>
    Public Sub PsplusTurnsQuickEditOffAndTranscribesToTheGivenFile()
        Dim quickEdit As Boolean = _app.App.ct.QuickEditMode
        _app.TypeLine("$psplus.Console.QuickEditMode = $true; $psplus.Console.QuickEditMode = $false")
        Assert.False(_app.App.ct.QuickEditMode)
        _app.TypeLine("$psplus.Console.QuickEditMode = $" & quickEdit.ToString)
        Dim file As String = Path.Combine(Path.GetTempPath, Guid.NewGuid.ToString & ".txt")
        _app.TypeLine("Start-Transcript -Path '" & file & "'")
        _app.TypeLine("'in the' + ' transcript'")
        _app.TypeLine("Stop-Transcript")
        Assert.Contains("in the transcript", IO.File.ReadAllText(file))
        IO.File.Delete(file)
    End Sub

    Private Function HistoryListed(ByVal line As String) As Boolean
        Return _app.Ui(Function() _app.App.UserControlCommandHistory.ListViewEx1.Items.Cast(Of ListViewItem).Any(Function(i) i.SubItems(1).Text = line))
    End Function

    <Fact>
    Public Sub HistoryAndPersistedModulesComeBackAtTheHostsStart()
        Const name As String = "Microsoft.PowerShell.Archive"
        _app.TypeLine("'kept' + 'command'")
        ' The Modules dialog as the ribbon opens it: the module and "persist" ticked, OK.
        _app.Ui(Sub() _app.App.BeginInvoke(New MethodInvoker(Sub() _app.Click(_app.App.ButtonItemModules))))
        WaitFor(Function() _app.Ui(Function() Application.OpenForms.OfType(Of dlgManageModules).Any(Function(f) f.Visible)), 60)
        _app.Ui(Sub()
                    Dim dlg As dlgManageModules = Application.OpenForms.OfType(Of dlgManageModules).First()
                    dlg.ListView1.Items.Cast(Of ListViewItem).First(Function(i) i.Text = name).Checked = True
                    dlg.CheckBoxPersist.Checked = True
                    dlg.Button1.PerformClick()
                End Sub)
        WaitFor(Function() _app.Ui(Function() Not Application.OpenForms.Cast(Of Form).Any(Function(f) f.Modal AndAlso f.Visible)), 60)
        Try
            ' The next session starts without them; the host's start brings them back.
            _app.TypeLine("Clear-History; Remove-Module " & name)
            Assert.False(HistoryListed("'kept' + 'command'"))
            Components.PlusHost.ConsoleHost.PSPlusHost.theConsoleHost.RestoreSession(main.pMainExec)
            _app.TypeLine("")
            Assert.True(HistoryListed("'kept' + 'command'"))
            ' The typed line may wrap at the console's width: its tail row comes before the output.
            Assert.Contains(name, _app.TypeLine("(Get-Module " & name & ").Name").Split({vbCrLf}, StringSplitOptions.None))
        Finally
            _app.TypeLine("Remove-Module " & name)
            _app.Ui(Sub()
                        UserSettingValues.SetUserSettingString(UserSettingValues.settingprops.ModuleList, "")
                        UserSettingValues.SetUserSettingBoolean(UserSettingValues.settingprops.PersistedModules, False)
                    End Sub)
        End Try
    End Sub

    ' Letters typed at the prompt are the console's, also those that are mnemonics of the ribbon
    ' (h Home, v View, c Collaborate, f the File button).
    <Fact>
    Public Sub TypedLettersReachTheConsole()
        _app.Click(_app.App.ButtonItemShowConsole)
        Assert.Contains(vbCrLf & "chess vivid check" & vbCrLf, _app.TypeLineKeys("echo ""chess vivid check"""))
    End Sub

    ' A Space in the completion list that "Get-" opens accepts only an entry the typed text still
    ' selects: no entry starts with "Get-Date;", so the Space is typed and the line runs as typed.
    <Fact>
    Public Sub ASpaceInTheCompletionListAcceptsOnlyAnEntryTheTextSelects()
        _app.Click(_app.App.ButtonItemShowConsole)
        Dim row As Integer = _app.Ui(Function() _app.App.ct.CursorPosition.Y)
        _app.FocusKeys(_app.App.ct.p1)
        _app.TypeKeys("Get-")
        WaitFor(Function() _app.Ui(Function() Application.OpenForms.OfType(Of contextmenuContainer).Any(Function(f) f.Visible)), 30)
        _app.TypeKeys("Date; ")
        _app.TypeLineKeys("'x'")
        Dim rows As String() = _app.RowsAfter(row, "Get-Date; 'x'").Split({vbCrLf}, StringSplitOptions.None)
        Assert.Contains(rows, Function(r) r.Contains(Date.Now.ToString("yyyy")))
        Assert.Contains("x", rows)
    End Sub

    ' The host reads the command typed at the prompt back from the console: its text, the caret
    ' in it, and whether the caret is at its end.
    <Fact>
    Public Sub TheHostReadsTheTypedCommandFromTheConsole()
        _app.Click(_app.App.ButtonItemShowConsole)
        _app.FocusKeys(_app.App.ct.p1)
        _app.TypeKeys("echo 12")
        WaitFor(Function() _app.Ui(Function() _app.App.PlusHost1.GetCurrentText()) = "echo 12", 30)
        _app.PressKeys("Left")
        WaitFor(Function() _app.Ui(Function() _app.App.PlusHost1.GetCurrentTextPos()) = "echo 1|2", 30)
        Assert.False(_app.Ui(Function() _app.App.PlusHost1.isAtEnd()))
        Assert.Contains(vbCrLf & "12" & vbCrLf, _app.TypeLineKeys(""))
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
