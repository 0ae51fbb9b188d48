Imports PSP.PermissionCheck

Public Class ScriptLibraryTests
    Implements IDisposable

    Private ReadOnly folder As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))
    Private ReadOnly host As New Form With {.Width = 400, .Height = 600}
    Private ReadOnly current As PSP.TreeViewSelector = PSP.GlobalVars._CurrentSolutionSet
    Private ReadOnly mailer As PSP.NotificationProvider = PSP.GlobalVars.SMTPProvider
    Private ReadOnly paneList As String = Path.Combine(CStr(PSP.cGetFolder.GetAppFolder(PermissionChecker.FolderType.Settings)), "quickclicklibrary.bin")
    Private ReadOnly savedPaneList As Byte() = If(File.Exists(paneList), File.ReadAllBytes(paneList), Nothing)

    ' As at the program's start: the editor data set is loaded, and the shipped schema and solution
    ' sets are found in Internal\SolutionSets beside the program (here: beside the tests).
    Public Sub New()
        Directory.CreateDirectory(folder)
        PSP.Components.CodeExpansion.Database.LoadEditorDatabase(Path.Combine(folder, "editor.bin"))
        PermissionChecker.permissionCheck(PermissionChecker.FolderType.TreeSchema) = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Internal", "SolutionSets")
        PSP.GlobalVars.SMTPProvider = New PSP.NotificationProvider With {.SenderEmailAddress = "me@example.org", .Timeout = 10}
        host.Show()
    End Sub

    ' The library's panes, its saved pane list and the mail settings are the program's own again
    ' afterwards.
    Public Sub Dispose() Implements IDisposable.Dispose
        SharingTests.StopAnswering()
        If savedPaneList Is Nothing Then File.Delete(paneList) Else File.WriteAllBytes(paneList, savedPaneList)
        PSP.GlobalVars._CurrentSolutionSet = current
        PSP.GlobalVars.SMTPProvider = mailer
        host.Dispose()
    End Sub

    ''' <summary>Opens the set file (default: a copy of the shipped "Getting Started") in a new library.</summary>
    Private Function OpenSet(ByRef library As PSP.QuickClickLibrary, Optional ByVal setfile As String = Nothing) As PSP.TreeViewSelector
        If setfile Is Nothing Then
            setfile = Path.Combine(folder, "GS.xml")
            If Not File.Exists(setfile) Then File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Internal", "SolutionSets", "Getting Started.xml"), setfile)
        End If
        library = New PSP.QuickClickLibrary With {.Dock = DockStyle.Fill, .firstInstance = True}
        host.Controls.Add(library)
        library.LoadNewPane(setfile, "GS", "GS")
        Return library.NavSelectedPanel()
    End Function

    ''' <summary>Writes a solution set file holding the given entries.</summary>
    Private Function WriteSet(ByVal name As String, ByVal entries As String) As String
        Dim setfile As String = Path.Combine(folder, name)
        File.WriteAllText(setfile, "<?xml version=""1.0"" encoding=""utf-8""?><TreeView Name=""" & Path.GetFileNameWithoutExtension(name) & """ Version=""1.1"">" & entries & "</TreeView>")
        Return setfile
    End Function

    Private Shared Function Entry(ByVal kind As String, ByVal name As String, ByVal content As String, Optional ByVal attributes As String = "") As String
        Return "<" & kind & " Name=""" & name & """ GUID=""" & Guid.NewGuid().ToString() & """ " & attributes & "><Content><![CDATA[" & content & "]]></Content></" & kind & ">"
    End Function

    Private Shared Function Node(ByVal tvs As PSP.TreeViewSelector, ByVal fullPath As String) As TreeNode
        Dim found As TreeNode = Nothing
        Dim walk As Action(Of TreeNodeCollection) = Sub(nodes)
                                                        For Each n As TreeNode In nodes
                                                            If n.FullPath = fullPath Then found = n
                                                            walk(n.Nodes)
                                                        Next
                                                    End Sub
        walk(tvs.TreeView1.Nodes)
        Return found
    End Function

    Friend Shared Function CallPrivate(ByVal target As Object, ByVal name As String, ByVal ParamArray args() As Object) As Object
        Return target.GetType().GetMethod(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(target, args)
    End Function

    ' Job: add entries (folder, script file) to a solution set; each addition is saved to the set's
    ' file, so the set opened again holds them.
    <Fact>
    Public Sub AddedFolderAndScriptAreSavedInTheSolutionSet()
        Dim library As PSP.QuickClickLibrary = Nothing
        Dim tvs = OpenSet(library)
        Dim script As String = Path.Combine(folder, "Backup Logs.ps1")
        File.WriteAllText(script, "Get-ChildItem *.log")
        tvs.TreeView1.SelectedNode = Node(tvs, "Getting Started")
        tvs.AddFolder("Tools")
        tvs.AddScript(script)

        Dim again = OpenSet(library)
        Dim entry = CType(Node(again, "Getting Started\Tools\Backup Logs").Tag, PSP.TreeEntry)
        Assert.Equal(PSP.TreeEntry.EntryType.Script, entry.Type)
        Assert.Equal(script, entry.Content)
    End Sub

    ' Job: load the library at start. The first start copies the shipped sets into the library
    ' folder and opens them; later starts open the panes listed when the library was last saved.
    <Fact>
    Public Sub StartOpensShippedSetsFirstAndThenTheSavedPaneList()
        File.Delete(paneList)
        Dim first As New PSP.QuickClickLibrary With {.firstInstance = True}
        host.Controls.Add(first)
        first.LoadPreviousPanes()
        Dim libdir As String = CStr(PSP.cGetFolder.GetAppFolder(PermissionChecker.FolderType.TreeDefinition))
        Assert.True(File.Exists(Path.Combine(libdir, "Getting Started.xml")))
        first.LoadNewPane(WriteSet("Admin.xml", Entry("One-Liner", "Disks", "Get-PSDrive")), "Admin", "Admin")

        Dim second As New PSP.QuickClickLibrary With {.firstInstance = True}
        host.Controls.Add(second)
        second.LoadPreviousPanes()
        Dim titles = second.NavigationPane1.Items.Cast(Of DevComponents.DotNetBar.BaseItem).Select(Function(b) b.Text).ToArray()
        Assert.Equal(New String() {"Getting Started", "Admin"}, titles)
    End Sub

    ' Job: merge another solution set: its folders join the same-named folders, and the result is
    ' saved to the current set's file.
    <Fact>
    Public Sub MergedSetJoinsSameNamedFoldersAndIsSaved()
        Dim library As PSP.QuickClickLibrary = Nothing
        Dim tvs = OpenSet(library)
        Dim other As String = WriteSet("Other.xml", "<Folder Name=""Getting Started"">" & Entry("One-Liner", "Uptime", "Get-Uptime") & "</Folder><Folder Name=""Extra"">" & Entry("One-Liner", "Date", "Get-Date") & "</Folder>")
        tvs.Merge(other)
        Dim again = OpenSet(library)
        Assert.NotNull(Node(again, "Getting Started\Uptime"))
        Assert.NotNull(Node(again, "Getting Started\Processes"))
        Assert.NotNull(Node(again, "Extra\Date"))
        Assert.Equal(1, again.TreeView1.Nodes.Cast(Of TreeNode).Count(Function(n) n.Text = "Getting Started"))
    End Sub

    ' Job: export (embed all scripts): linked script files are written into the set as embedded
    ' scripts, so the single file can be shared.
    <Fact>
    Public Sub ExportEmbedsLinkedScriptsInTheSetFile()
        Dim script As String = Path.Combine(folder, "Report.ps1")
        File.WriteAllText(script, "Get-Service | Export-Csv services.csv")
        Dim library As PSP.QuickClickLibrary = Nothing
        Dim setfile As String = WriteSet("Linked.xml", Entry("Script", "Report", script))
        OpenSet(library, setfile).Export(False)
        File.Delete(script)
        Dim e = CType(Node(OpenSet(library, setfile), "Report").Tag, PSP.TreeEntry)
        Assert.Equal(PSP.TreeEntry.EntryType.EmbeddedScript, e.Type)
        Assert.Equal("Get-Service | Export-Csv services.csv", e.Content)
    End Sub

    ' Job: rename and delete entries; both are saved at once.
    <Fact>
    Public Sub RenamedAndDeletedEntriesAreSaved()
        Dim library As PSP.QuickClickLibrary = Nothing
        Dim tvs = OpenSet(library)
        CallPrivate(tvs, "TreeView1_AfterLabelEdit", tvs.TreeView1, New NodeLabelEditEventArgs(Node(tvs, "Getting Started\Services"), "Running services"))
        tvs.TreeView1.SelectedNode = Node(tvs, "Getting Started\Drives")
        tvs.DeleteEntry(False)
        Dim again = OpenSet(library)
        Dim names = Node(again, "Getting Started").Nodes.Cast(Of TreeNode).Select(Function(n) n.Text).ToArray()
        Assert.Equal(New String() {"Processes", "Running services", "Hello World"}, names)
    End Sub

    ' Job: rearrange entries: an entry cut from one folder and pasted into another is saved there.
    <Fact>
    Public Sub CutEntryIsPastedIntoAnotherFolder()
        Dim library As PSP.QuickClickLibrary = Nothing
        Dim tvs = OpenSet(library, WriteSet("Move.xml", "<Folder Name=""A"">" & Entry("One-Liner", "Date", "Get-Date") & "</Folder><Folder Name=""B"" />"))
        tvs.TreeView1.SelectedNode = Node(tvs, "A\Date")
        CallPrivate(tvs, "CutToolStripMenuItem_Click", Nothing, EventArgs.Empty)
        tvs.TreeView1.SelectedNode = Node(tvs, "B")
        CallPrivate(tvs, "PasteToolStripMenuItem_Click", Nothing, EventArgs.Empty)
        Dim again = OpenSet(library, Path.Combine(folder, "Move.xml"))
        Assert.Null(Node(again, "A\Date"))
        Assert.Equal("Get-Date", CType(Node(again, "B\Date").Tag, PSP.TreeEntry).Content)
    End Sub

    ' Job: embed a linked script into the library, and save an embedded one out as a file again.
    <Fact>
    Public Sub EmbeddedScriptCanBeSavedOutAsAFileAgain()
        Dim script As String = Path.Combine(folder, "Clean.ps1")
        File.WriteAllText(script, "Remove-Item $env:TEMP -Recurse")
        Dim library As PSP.QuickClickLibrary = Nothing
        Dim setfile As String = WriteSet("Embed.xml", Entry("Script", "Clean", script))
        Dim tvs = OpenSet(library, setfile)
        tvs.TreeView1.SelectedNode = Node(tvs, "Clean")
        Assert.True(tvs.EmbedEntry())
        File.Delete(script)
        Dim embedded = CType(Node(OpenSet(library, setfile), "Clean").Tag, PSP.TreeEntry)
        Assert.Equal(PSP.TreeEntry.EntryType.EmbeddedScript, embedded.Type)
        Assert.Equal("Remove-Item $env:TEMP -Recurse", embedded.Content)

        Assert.True(tvs.ExbedEntry())
        Assert.Equal("Remove-Item $env:TEMP -Recurse", File.ReadAllText(script))
        Dim linked = CType(Node(OpenSet(library, setfile), "Clean").Tag, PSP.TreeEntry)
        Assert.Equal(PSP.TreeEntry.EntryType.Script, linked.Type)
        Assert.Equal(script, linked.Content)
    End Sub

    ' Job: expand a library shortcut: loading a set registers each entry's shortcut word, and the
    ' library hands out the entry's code for it (a script file entry gives the file's text).
    <Fact>
    Public Sub ShortcutWordGivesTheEntrysCode()
        Dim script As String = Path.Combine(folder, "Top.ps1")
        File.WriteAllText(script, "Get-Process | Select-Object -First 5")
        Dim library As PSP.QuickClickLibrary = Nothing
        OpenSet(library, WriteSet("Short.xml", Entry("One-Liner", "Date", "Get-Date -Format s", "Shortcut=""now""") & Entry("Script", "Top", script, "Shortcut=""Top5""")))
        Dim code As String = ""
        library.GetQuickClickCode(PSP.GlobalVars.QuickClickShortcutRef("now"), code)
        Assert.Equal("Get-Date -Format s", code)
        library.GetQuickClickCode(PSP.GlobalVars.QuickClickShortcutRef("top5"), code)
        Assert.Equal("Get-Process | Select-Object -First 5", code)
    End Sub

    ' Job: e-mail a library entry: the entry's code goes as the body to the address typed in.
    <Fact>
    Public Sub EmailedEntryReachesTheMailServer()
        Dim library As PSP.QuickClickLibrary = Nothing
        Dim tvs = OpenSet(library)
        Dim port As Integer
        Dim received = SharingTests.SmtpOnce(port)
        With PSP.GlobalVars.SMTPProvider
            .ServerName = "127.0.0.1" : .Port = port
        End With
        tvs.TreeView1.SelectedNode = Node(tvs, "Getting Started\Drives")
        Dim dialogs = SharingTests.Answer(Sub(f) CType(f, PSP.FormInputBox).TextBoxInput.Text = "you@example.org", DialogResult.OK)
        tvs.EmailCurrentNode(PSP.TreeViewSelector.InsertMode.ConsoleExecute)
        Assert.True(received.Wait(10000))
        Assert.Contains("RCPT TO:<you@example.org>", received.Result)
        Assert.Contains("Get-PSDrive -PSProvider FileSystem", received.Result)
    End Sub

    ' A missing set, a set already loaded and a file that does not follow solutionsetschema.xsd
    ' are refused (the script API gets the reason).
    <Fact>
    Public Sub SetsThatCannotBeLoadedAreRefused()
        Dim library As PSP.QuickClickLibrary = Nothing
        OpenSet(library)
        Dim refused = Function(p As String) Assert.ThrowsAny(Of Exception)(Sub() library.LoadNewPaneAPI(p, "x", "x")).Message
        Assert.Contains("does not exist", refused(Path.Combine(folder, "none.xml")))
        Assert.Contains("already loaded", refused(Path.Combine(folder, "GS.xml")))
        Assert.Contains("invalid", refused(WriteSet("Bad.xml", "<Folder><Bogus/></Folder>")))
        library.LoadNewPaneAPI(WriteSet("Good.xml", Entry("One-Liner", "Date", "Get-Date")), "Good", "Good")
        Assert.Equal(3, library.NavigationPane1.Items.Count)
    End Sub

    ' The file's nesting is kept: an empty folder holds nothing, and an entry listed twice under
    ' the same parent (same GUID) appears once.
    <Fact>
    Public Sub LoadedTreeFollowsTheNestingOfTheFile()
        Dim twice As String = Entry("One-Liner", "Date", "Get-Date")
        Dim library As PSP.QuickClickLibrary = Nothing
        Dim tvs = OpenSet(library, WriteSet("Nest.xml", "<Folder Name=""Empty"" /><Folder Name=""Full"">" & twice & twice & "</Folder>" & Entry("One-Liner", "Top", "1")))
        Assert.Equal(New String() {"Empty", "Full", "Top"}, tvs.TreeView1.Nodes.Cast(Of TreeNode).Select(Function(n) n.Text).ToArray())
        Assert.Equal(0, Node(tvs, "Empty").Nodes.Count)
        Assert.Equal(1, Node(tvs, "Full").Nodes.Count)
    End Sub

    ' Find selects each match and asks whether to go on; No ends the search there. Nothing found
    ' is reported.
    <Fact>
    Public Sub FindStopsAtTheMatchWhereTheUserSaysNo()
        Dim library As PSP.QuickClickLibrary = Nothing
        Dim tvs = OpenSet(library, WriteSet("Find.xml", "<Folder Name=""Tools"">" & Entry("One-Liner", "Clean tools", "1") & "</Folder>" & Entry("One-Liner", "Other", "Get-Tools")))
        tvs.ToolStripTextBox1.Text = "TOOLS"
        Dim asked = SharingTests.Answer(Nothing, DialogResult.No)
        CallPrivate(tvs, "ToolStripButton9_Click", Nothing, EventArgs.Empty)
        Assert.Equal(New String() {"Search"}, asked.ToArray())
        Assert.Equal("Tools", tvs.TreeView1.SelectedNode.Text)

        tvs.ToolStripTextBox1.Text = "nowhere"
        asked = SharingTests.Answer(Nothing, DialogResult.OK)
        CallPrivate(tvs, "ToolStripButton9_Click", Nothing, EventArgs.Empty)
        Assert.Equal(New String() {"QuickClick Library Find"}, asked.ToArray())
    End Sub

    ' Without a mail server, or when sending fails, the e-mail settings are asked for.
    <Fact>
    Public Sub EmailFailuresAskForTheEmailSettings()
        Dim library As PSP.QuickClickLibrary = Nothing
        Dim tvs = OpenSet(library)
        Dim asked As Integer = 0
        AddHandler tvs.eEmailSetting, Sub() asked += 1
        tvs.TreeView1.SelectedNode = Node(tvs, "Getting Started\Drives")
        Dim dialogs = SharingTests.Answer(Nothing, DialogResult.OK)
        tvs.EmailCurrentNode(PSP.TreeViewSelector.InsertMode.ConsoleExecute)
        Assert.Equal(New String() {"Email Configuration"}, dialogs.ToArray())
        Assert.Equal(1, asked)

        With PSP.GlobalVars.SMTPProvider
            .ServerName = "127.0.0.1" : .Port = SharingTests.FreePort()
        End With
        SharingTests.Answer(Sub(f) CType(f, PSP.FormInputBox).TextBoxInput.Text = "you@example.org", DialogResult.OK)
        tvs.EmailCurrentNode(PSP.TreeViewSelector.InsertMode.ConsoleExecute)
        Assert.Equal(2, asked)
    End Sub
End Class
