Imports System.Reflection

<Collection("App")>
Public Class ToolsTests
    Private ReadOnly fx As AppFixture

    Public Sub New(ByVal fixture As AppFixture)
        fx = fixture
    End Sub

    ' Runs a form's private handler or method the way its button or caller does.
    Private Shared Function Run(target As Object, name As String, ParamArray args() As Object) As Object
        Return target.GetType().GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(target, args)
    End Function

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

    ' Regular expression validator (ribbon): Match lists every match, one per line.
    <Fact>
    Public Sub RegExMatchListsTheMatches()
        Dim found As String = ""
        fx.Ui(Sub() RemoteTests.Answer(Sub() fx.Click(fx.App.ButtonItemRegExEval), Sub(f)
                                                                                    Dim dlg = CType(f, PSP.dlgRegExValidator)
                                                                                    dlg.TextBoxXRegEx.Text = "\d+"
                                                                                    dlg.RichTextBoxExValue.Text = "a 12 b 345"
                                                                                    dlg.ButtonXMatch.PerformClick()
                                                                                    found = dlg.TextBoxXMatchesFound.Text
                                                                                    dlg.Close()
                                                                                End Sub))
        Assert.Equal("12" & Environment.NewLine & "345" & Environment.NewLine, found)
    End Sub

    ' Find files: the crawl collects the .ps1 files of the folder and its subfolders, nothing else.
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
                dlg.TextBox1.Text = dir
                Assert.True(dlg.OK_Button.Enabled)
                dlg.c = New Collection
                Run(dlg, "DoCrawl")
                Dim found = dlg.c.Cast(Of String)().Select(Function(f) Path.GetFileName(f)).OrderBy(Function(f) f).ToArray()
                Assert.Equal(New String() {"a.ps1", "d.ps1"}, found)
                Assert.Equal("2", dlg.LabelFiles.Text)

                dlg.TextBox1.Text = Path.Combine(dir, "missing")
                Assert.False(dlg.OK_Button.Enabled)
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

    ' Diagnose at start: OK deletes only the chosen settings files, and "delete all cached data"
    ' empties the completion cache folder but keeps it.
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
                dlg.CheckBoxDockingDefault.Checked = True
                dlg.CheckBoxHistory.Checked = True
                dlg.CheckBoxDeleteCacheAll.Checked = True
                Run(dlg, "OK_Button_Click", dlg, EventArgs.Empty)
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

    ' Associate files: a newly checked Start-menu option writes the two shortcuts through
    ' CreateObject("WScript.Shell"). The shortcut and launcher paths are Windows install paths, so
    ' the test points them into a temp folder.
    <Fact>
    Public Sub AssociateFilesWritesTheStartMenuShortcuts()
        Dim dir As String = NewTempDir()
        Dim launcher As String = Path.Combine(dir, "PSPEditor.exe")
        File.WriteAllText(launcher, "")
        Try
            Using dlg As New PSP.dlgAssociateFiles()
                Dim t As Type = GetType(PSP.dlgAssociateFiles)
                t.GetField("_launcher", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(dlg, launcher)
                t.GetField("_checkpath", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(dlg, Path.Combine(dir, "PowerShellPlus.lnk"))
                t.GetField("_checkpath2", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(dlg, Path.Combine(dir, "PowerShell Editor.lnk"))
                dlg.CheckBox2.Checked = True
                Run(dlg, "FinalizeSettings")
            End Using
            Assert.True(File.Exists(Path.Combine(dir, "PowerShellPlus.lnk")), "Start menu shortcut not written")
            Assert.True(File.Exists(Path.Combine(dir, "PowerShell Editor.lnk")))
        Finally
            Directory.Delete(dir, True)
        End Try
    End Sub
    ' Context help in the console: F1 shows the help page of the command typed at the prompt.
    <Fact>
    Public Sub F1InTheConsoleShowsHelpForTheTypedCommand()
        ' The help pages are written from the cache the program builds after its start.
        Assert.True(AppFixture.Within(180, Function() PSP.Components.PlusHost.main.isIsenseInitialized))
        fx.WaitForPrompt()
        NativeAPI.Native.SendText("gci")
        Try
            Assert.True(AppFixture.Within(20, Function() fx.ConsoleText.TrimEnd().EndsWith("> gci")))
            fx.Ui(Sub()
                      fx.App.Activate()
                      fx.App.ct.p1.Focus()
                  End Sub)
            fx.Press(fx.App.ct.p1, Keys.F1)
            Assert.True(fx.Ui(Function() fx.App.helpform.Visible))
            Assert.Contains("Get-ChildItem", fx.Ui(Function() fx.App.helpform.WebHelp1.TextBoxPlain.Text))
        Finally
            fx.Ui(Sub() fx.App.helpform.Hide())
            ' The typed word is taken back, as the user does.
            NativeAPI.Native.SendText(New String(ControlChars.Back, 3))
            fx.WaitForPrompt()
        End Try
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
End Class
