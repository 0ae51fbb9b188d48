<Collection("App")>
Public Class ToolsTests
    Private ReadOnly fx As AppFixture

    Public Sub New(ByVal fixture As AppFixture)
        fx = fixture
    End Sub

    Private Shared Function NewTempDir() As String
        Dim dir As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        Return dir
    End Function

    ' Create GUID (ribbon): the dialog's button puts a new GUID in the label.
    <Fact>
    Public Sub CreateGuidShowsANewGuid()
        Dim first As String = "", second As String = ""
        fx.Ui(Sub() RemoteTests.Answer(Sub() fx.Click(fx.App.ButtonItemNewGUID), Sub(f)
                                                                                  Dim dlg = CType(f, PSP.dlgCreateGUID)
                                                                                  first = dlg.LabelXGuid.Text
                                                                                  dlg.ButtonXCreateGUID.PerformClick()
                                                                                  second = dlg.LabelXGuid.Text
                                                                                  dlg.Close()
                                                                              End Sub))
        Dim g As Guid
        Assert.True(Guid.TryParse(second, g))
        Assert.NotEqual(first, second)
    End Sub

    ' Find files (a dialog the program shows from nowhere): Start collects the .ps1 files of the
    ' folder and its subfolders, nothing else, and asks whether to go on.
    <Fact>
    Public Sub FindFilesCollectsScriptsUnderTheFolder()
        Dim dir As String = NewTempDir()
        Directory.CreateDirectory(Path.Combine(dir, "sub"))
        File.WriteAllText(Path.Combine(dir, "a.ps1"), "")
        File.WriteAllText(Path.Combine(dir, "b.ps1xml"), "")
        File.WriteAllText(Path.Combine(dir, "c.txt"), "")
        File.WriteAllText(Path.Combine(dir, "sub", "d.ps1"), "")
        Try
            Using dlg As New PSP.dlgFindFiles()
                Dim seen = fx.Ui(Function() RemoteTests.Answer(Sub() dlg.ShowDialog(fx.App),
                                                                Sub(f)
                                                                    dlg.TextBox1.Text = Path.Combine(dir, "missing")
                                                                    Assert.False(dlg.OK_Button.Enabled)
                                                                    dlg.TextBox1.Text = dir
                                                                    dlg.OK_Button.PerformClick()
                                                                End Sub,
                                                                Sub(f) f.DialogResult = DialogResult.Yes))
                Assert.Equal("Complete Import from Folder Structure", seen(1))
                Dim found = dlg.c.Cast(Of String)().Select(Function(f) Path.GetFileName(f)).OrderBy(Function(f) f).ToArray()
                Assert.Equal(New String() {"a.ps1", "d.ps1"}, found)
                Assert.Equal(DialogResult.OK, dlg.DialogResult)
            End Using
        Finally
            Directory.Delete(dir, True)
        End Try
    End Sub

    ' Keyword lists (Options, Code Completion page, its list button): OK writes both list files and
    ' reloads the shared table from them; a keyword in both lists stays blocked, entries are
    ' trimmed and lowercased.
    <Fact>
    Public Sub ListManagerSavesAndReloadsTheKeywordLists()
        Dim dir As String = NewTempDir()
        Dim oldWhite As String = PSP.GlobalVars.keyfilename1, oldBlack As String = PSP.GlobalVars.keyfilename2
        Dim oldTable As New Dictionary(Of String, Boolean)(PSP.GlobalVars._authorizedexec)
        PSP.GlobalVars.keyfilename1 = Path.Combine(dir, "whitelist.txt")
        PSP.GlobalVars.keyfilename2 = Path.Combine(dir, "blacklist.txt")
        Try
            Dim seen = fx.Ui(Function() RemoteTests.Answer(Sub() fx.Click(fx.App.ButtonItemOptions),
                                                            Sub(f)
                                                                Dim options = CType(f, PSP.dlgGeneralOptions)
                                                                fx.Click(options.ButtonItemAutoCompletion)
                                                                fx.Click(options.ButtonItemUpdateBWLists)
                                                            End Sub,
                                                            Sub(f)
                                                                Dim dlg = CType(f, PSP.dlgListManager)
                                                                dlg.TextBoxWhite.Text = "Get-Item" & vbCrLf & " Remove-Item " & vbCrLf
                                                                dlg.TextBoxBlack.Text = "remove-item" & vbCrLf & "Stop-Computer" & vbCrLf
                                                                dlg.OK_Button.PerformClick()
                                                            End Sub,
                                                            Sub(f) CType(f, PSP.dlgGeneralOptions).Cancel_Button.PerformClick()))
            Assert.Equal(3, seen.Count)
            Assert.Contains("Stop-Computer", File.ReadAllText(PSP.GlobalVars.keyfilename2))
            Dim table = PSP.GlobalVars._authorizedexec
            Assert.True(table("get-item"))
            Assert.False(table("remove-item"))
            Assert.False(table("stop-computer"))
            Assert.Equal(3, table.Count)
        Finally
            PSP.GlobalVars.keyfilename1 = oldWhite
            PSP.GlobalVars.keyfilename2 = oldBlack
            PSP.GlobalVars._authorizedexec.Clear()
            For Each kv In oldTable
                PSP.GlobalVars._authorizedexec.Add(kv.Key, kv.Value)
            Next
            Directory.Delete(dir, True)
        End Try
    End Sub

    ' Diagnose at start (Shift held while the program starts, which shows the dialog modally; the
    ' shared main window has started already): OK deletes only the chosen settings files, and
    ' "delete all cached data" empties the completion cache folder but keeps it.
    <Fact>
    Public Sub DiagnoseDeletesTheChosenSettingsAndCaches()
        Dim settings As String = PSP.FolderFactory.GetFolder(PSP.FolderFactory.FolderType.Settings)
        Dim cache As String = PSP.FolderFactory.GetFolder(PSP.FolderFactory.FolderType.CodeCompletion)
        Dim layout As String = Path.Combine(settings, "layout.xml")
        Dim history As String = Path.Combine(settings, "history.csv")
        Dim recents As String = Path.Combine(settings, "recents.xml")
        Dim cached As String = Path.Combine(cache, "codecompletion.bin")
        Dim hadRecents As Boolean = File.Exists(recents)
        Dim oldLog As Boolean = PSP.GlobalVars._diagnoselog, oldBuild As Boolean = PSP.GlobalVars._ManageCacheBuild
        For Each f In {layout, history, cached}
            File.WriteAllText(f, "x")
        Next
        If Not hadRecents Then File.WriteAllText(recents, "<x/>")
        Try
            Using dlg As New PSP.dlgDiagnoseOptions()
                fx.Ui(Function() RemoteTests.Answer(Sub() dlg.ShowDialog(),
                                                    Sub(f)
                                                        dlg.CheckBoxDockingDefault.Checked = True
                                                        dlg.CheckBoxHistory.Checked = True
                                                        dlg.CheckBoxDeleteCacheAll.Checked = True
                                                        dlg.OK_Button.PerformClick()
                                                    End Sub))
                Assert.Equal(DialogResult.OK, dlg.DialogResult)
            End Using
            Assert.False(File.Exists(layout))
            Assert.False(File.Exists(history))
            Assert.True(File.Exists(recents))
            Assert.False(File.Exists(cached))
            Assert.True(Directory.Exists(cache))
            Assert.True(PSP.GlobalVars._ManageCacheBuild)
        Finally
            If Not hadRecents Then File.Delete(recents)
            PSP.GlobalVars._diagnoselog = oldLog
            PSP.GlobalVars._ManageCacheBuild = oldBuild
        End Try
    End Sub

    ' Associate files (Options, Startup page, Associate Files; the program runs as an administrator
    ' here, so it shows the dialog): a newly checked Start-menu option writes the two shortcuts
    ' through CreateObject("WScript.Shell") into the Programs folder (Mono names none: the current
    ' folder). The launcher is looked for beside the program.
    <Fact>
    Public Sub AssociateFilesWritesTheStartMenuShortcuts()
        Dim launcher As String = Path.Combine(Path.GetDirectoryName(Application.ExecutablePath), "Internal", "PSPEditor.exe")
        Dim links = {"PowerShellPlus.lnk", "PowerShell Editor.lnk"}.Select(Function(n) Path.GetFullPath(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Programs), n))).ToArray()
        File.WriteAllText(launcher, "")
        Try
            Dim seen = fx.Ui(Function() RemoteTests.Answer(Sub() fx.Click(fx.App.ButtonItemOptions),
                                                            Sub(f) fx.Click(CType(f, PSP.dlgGeneralOptions).ButtonItemAssociateFiles),
                                                            Sub(f)
                                                                Dim dlg = CType(f, PSP.dlgAssociateFiles)
                                                                dlg.CheckBox2.Checked = True
                                                                dlg.OK_Button.PerformClick()
                                                            End Sub,
                                                            Sub(f) CType(f, PSP.dlgGeneralOptions).Cancel_Button.PerformClick()))
            Assert.Equal(3, seen.Count)
            For Each l In links
                Assert.True(File.Exists(l), l & " not written")
            Next
        Finally
            File.Delete(launcher)
            For Each l In links
                File.Delete(l)
            Next
        End Try
    End Sub

    ' Context help in the console: F1 shows the help page of the command typed at the prompt.
    <Fact>
    Public Sub F1InTheConsoleShowsHelpForTheTypedCommand()
        ' The help pages are written from the cache the program builds after its start.
        Assert.True(AppFixture.Within(180, Function() PSP.Components.PlusHost.main.isIsenseInitialized))
        fx.WaitForPrompt()
        fx.FocusKeys(fx.App.ct.p1)
        fx.TypeKeys("gci")
        Try
            fx.PressKeys("F1")
            Assert.True(fx.Ui(Function() fx.App.helpform.Visible))
            Assert.Contains("Get-ChildItem", fx.Ui(Function() fx.App.helpform.WebHelp1.TextBoxPlain.Text))
        Finally
            fx.Ui(Sub() fx.App.helpform.Hide())
            ' The typed word is taken back, as the user does.
            fx.FocusKeys(fx.App.ct.p1)
            For i As Integer = 1 To 3
                fx.PressKeys("BackSpace")
            Next
            fx.WaitForPrompt()
        End Try
        Assert.EndsWith(">", fx.ConsoleText.TrimEnd())
    End Sub

    ' Help: a cmdlet's help page is written from the engine's Get-Help data; an alias writes the
    ' page of its cmdlet; a name without help writes nothing.
    <Fact>
    Public Sub HelpPageIsWrittenFromGetHelp()
        Dim dir As String = NewTempDir()
        Dim rs As System.Management.Automation.Runspaces.Runspace = System.Management.Automation.Runspaces.RunspaceFactory.CreateRunspace()
        rs.Open()
        Try
            Dim page As String = PSP.HelpPageGenerator.CreateHelpFile("Get-ChildItem", Path.Combine(dir, "Get-ChildItem.htm"), rs)
            Dim html As String = File.ReadAllText(page)
            Assert.Contains("<h1 class=""Heading1"">Get-ChildItem</h1>", html)
            Assert.Contains("-LiteralPath", html)
            Assert.Equal(page, PSP.HelpPageGenerator.CreateHelpFile("gci", Path.Combine(dir, "gci.htm"), rs))
            Assert.Null(PSP.HelpPageGenerator.CreateHelpFile("No-SuchCommand", Path.Combine(dir, "No-SuchCommand.htm"), rs))
            Assert.False(File.Exists(Path.Combine(dir, "No-SuchCommand.htm")))
        Finally
            rs.Close()
            Directory.Delete(dir, True)
        End Try
    End Sub
    ' Help: a WMI class page asked for while a cmdlet page is being written leaves that page whole.
    <Fact>
    Public Sub HelpPageStaysWholeWhileAnotherIsAskedFor()
        Dim dir As String = NewTempDir()
        Dim rs As System.Management.Automation.Runspaces.Runspace = System.Management.Automation.Runspaces.RunspaceFactory.CreateRunspace()
        rs.Open()
        Dim done As Boolean = False
        Dim other As New Threading.Thread(Sub()
                                              While Not Threading.Volatile.Read(done)
                                                  PSP.HelpPageGenerator.CreateWMIHelpFile("Win32_Process", Path.Combine(dir, "Win32_Process.htm"))
                                              End While
                                          End Sub)
        Try
            other.Start()
            Dim html As String = File.ReadAllText(PSP.HelpPageGenerator.CreateHelpFile("Get-ChildItem", Path.Combine(dir, "Get-ChildItem.htm"), rs))
            Assert.Contains("<h1 class=""Heading1"">Get-ChildItem</h1>", html)
            Assert.Contains("-LiteralPath", html)
        Finally
            Threading.Volatile.Write(done, True)
            other.Join()
            rs.Close()
            Directory.Delete(dir, True)
        End Try
    End Sub
End Class
