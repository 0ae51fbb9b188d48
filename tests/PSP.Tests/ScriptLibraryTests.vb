Imports System.Xml.Linq
Imports PSP.PermissionCheck

' The script library of the main window: each test opens its own solution set as a pane and works
' it through the pane's context menu, tool bar and the console, as the user does; what is saved is
' read back from the set's file. The panes opened are closed again.
<Collection("App")>
Public Class ScriptLibraryTests
    Implements IDisposable

    Private ReadOnly fx As AppFixture
    Private ReadOnly library As PSP.QuickClickLibrary
    Private ReadOnly folder As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))
    Private ReadOnly current As PSP.TreeViewSelector = PSP.GlobalVars._CurrentSolutionSet
    Private ReadOnly mailer As PSP.NotificationProvider = PSP.GlobalVars.SMTPProvider
    Private ReadOnly paneList As String = Path.Combine(CStr(PSP.cGetFolder.GetAppFolder(PermissionChecker.FolderType.Settings)), "quickclicklibrary.bin")
    Private ReadOnly savedPaneList As Byte() = If(File.Exists(paneList), File.ReadAllBytes(paneList), Nothing)
    Private ReadOnly panes As List(Of Object)
    Private ReadOnly paneControls As List(Of Control)
    ' The e-mail command's address box, answered with an address.
    Private ReadOnly TypeAddress As Action(Of Form) = Sub(f)
                                                         CType(f, PSP.FormInputBox).TextBoxInput.Text = "you@example.org"
                                                         f.DialogResult = DialogResult.OK
                                                     End Sub

    Public Sub New(ByVal fixture As AppFixture)
        fx = fixture
        library = fx.App.QuickClickLibrary
        Directory.CreateDirectory(folder)
        panes = fx.Ui(Function() library.NavigationPane1.Items.Cast(Of Object).ToList())
        paneControls = fx.Ui(Function() library.NavigationPane1.Controls.Cast(Of Control).ToList())
        PSP.GlobalVars.SMTPProvider = New PSP.NotificationProvider With {.SenderEmailAddress = "me@example.org", .Timeout = 10}
    End Sub

    ' The library's panes, its saved pane list and the mail settings are the program's own again
    ' afterwards.
    Public Sub Dispose() Implements IDisposable.Dispose
        fx.Ui(Sub()
                  For Each c In library.NavigationPane1.Controls.Cast(Of Control).Except(paneControls).ToList()
                      library.NavigationPane1.Controls.Remove(c)
                      c.Dispose()
                  Next
                  For Each item In library.NavigationPane1.Items.Cast(Of Object).Except(panes).ToList()
                      library.NavigationPane1.Items.Remove(item)
                  Next
                  library.NavigationPane1.RecalcLayout()
              End Sub)
        If savedPaneList Is Nothing Then File.Delete(paneList) Else File.WriteAllBytes(paneList, savedPaneList)
        PSP.GlobalVars._CurrentSolutionSet = current
        PSP.GlobalVars.SMTPProvider = mailer
    End Sub

    ''' <summary>Opens the set file (default: a copy of the shipped "Getting Started") as a pane of the main window's library.</summary>
    Private Function OpenSet(Optional ByVal setfile As String = Nothing) As PSP.TreeViewSelector
        If setfile Is Nothing Then
            setfile = Path.Combine(folder, "GS.xml")
            If Not File.Exists(setfile) Then File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Internal", "SolutionSets", "Getting Started.xml"), setfile)
        End If
        Dim name As String = Path.GetFileNameWithoutExtension(setfile)
        Return fx.Ui(Function()
                         library.LoadNewPane(setfile, name, name)
                         Return library.NavSelectedPanel()
                     End Function)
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

    ''' <summary>The entry the set file holds at the path of names (folder\...\entry), or Nothing.</summary>
    Private Shared Function Saved(ByVal setfile As String, ByVal fullPath As String) As XElement
        Dim el As XElement = XDocument.Load(setfile).Root
        For Each name In fullPath.Split("\"c)
            If el Is Nothing Then Return Nothing
            el = el.Elements().FirstOrDefault(Function(x) CStr(x.Attribute("Name")) = name)
        Next
        Return el
    End Function

    Private Function Node(ByVal tvs As PSP.TreeViewSelector, ByVal fullPath As String) As TreeNode
        Return fx.Ui(Function()
                         Dim found As TreeNode = Nothing
                         Dim walk As Action(Of TreeNodeCollection) = Sub(nodes)
                                                                         For Each n As TreeNode In nodes
                                                                             If n.FullPath = fullPath Then found = n
                                                                             walk(n.Nodes)
                                                                         Next
                                                                     End Sub
                         walk(tvs.TreeView1.Nodes)
                         Return found
                     End Function)
    End Function

    ''' <summary>Selects the node and chooses the context menu item, answering the windows it opens in order.</summary>
    Private Function Choose(ByVal tvs As PSP.TreeViewSelector, ByVal fullPath As String, ByVal item As ToolStripMenuItem, ByVal ParamArray answers() As Action(Of Form)) As List(Of String)
        Dim n = Node(tvs, fullPath)
        Return fx.Ui(Function()
                         tvs.TreeView1.SelectedNode = n
                         Return RemoteTests.Answer(Sub() item.PerformClick(), answers)
                     End Function)
    End Function

    ''' <summary>Types the text into the label edit box the tree shows and presses Enter.</summary>
    Private Sub EditLabel(ByVal tvs As PSP.TreeViewSelector, ByVal text As String)
        fx.Ui(Sub()
                  Dim box = tvs.TreeView1.Controls.OfType(Of TextBox).Single()
                  box.Text = text
                  tvs.TreeView1.SelectedNode.EndEdit(False)
              End Sub)
    End Sub

    Private Shared Function Reply(ByVal r As DialogResult) As Action(Of Form)
        Return Sub(f) f.DialogResult = r
    End Function

    ' Job: add entries (folder, script file) to a solution set; each addition is saved to the set's
    ' file.
    <Fact>
    Public Sub AddedFolderAndScriptAreSavedInTheSolutionSet()
        Dim tvs = OpenSet()
        Dim script As String = Path.Combine(folder, "Backup Logs.ps1")
        File.WriteAllText(script, "Get-ChildItem *.log")
        Choose(tvs, "Getting Started", tvs.ContainerToolStripMenuItem)
        EditLabel(tvs, "Tools")
        Choose(tvs, "Getting Started\Tools", tvs.ScriptFromFileToolStripMenuItem, DocumentsTests.FileName(script))
        Dim entry = Saved(Path.Combine(folder, "GS.xml"), "Getting Started\Tools\Backup Logs")
        Assert.Equal("Script", entry.Name.LocalName)
        Assert.Equal(script, entry.Element("Content").Value)
    End Sub

    ' Job: load the library at start. The first start copies the shipped sets into the library
    ' folder and opens them; later starts open the panes listed when the library was last saved.
    <Fact>
    Public Sub StartOpensShippedSetsFirstAndThenTheSavedPaneList()
        fx.Ui(Sub()
                  Using host As New Form With {.Width = 400, .Height = 600}
                      host.Show()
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
                  End Using
              End Sub)
    End Sub

    ' Job: merge another solution set: its folders join the same-named folders, and the result is
    ' saved to the current set's file.
    <Fact>
    Public Sub MergedSetJoinsSameNamedFoldersAndIsSaved()
        Dim tvs = OpenSet()
        Dim other As String = WriteSet("Other.xml", "<Folder Name=""Getting Started"">" & Entry("One-Liner", "Uptime", "Get-Uptime") & "</Folder><Folder Name=""Extra"">" & Entry("One-Liner", "Date", "Get-Date") & "</Folder>")
        Choose(tvs, "Getting Started", tvs.MergeToolStripMenuItem, DocumentsTests.FileName(other))
        Dim setfile As String = Path.Combine(folder, "GS.xml")
        Assert.NotNull(Saved(setfile, "Getting Started\Uptime"))
        Assert.NotNull(Saved(setfile, "Getting Started\Processes"))
        Assert.NotNull(Saved(setfile, "Extra\Date"))
        Assert.Equal(1, XDocument.Load(setfile).Root.Elements().Count(Function(x) CStr(x.Attribute("Name")) = "Getting Started"))
    End Sub

    ' A merged set's empty folder (saved as an element without end tag) holds none of the entries after it.
    <Fact>
    Public Sub MergedEmptyFolderLeavesTheNextFolderAtItsLevel()
        Dim tvs = OpenSet()
        Dim other As String = WriteSet("Empty.xml", "<Folder Name=""Empty"" /><Folder Name=""Extra"">" & Entry("One-Liner", "Date", "Get-Date") & "</Folder>")
        Choose(tvs, "Getting Started", tvs.MergeToolStripMenuItem, DocumentsTests.FileName(other))
        Dim setfile As String = Path.Combine(folder, "GS.xml")
        Assert.NotNull(Saved(setfile, "Extra\Date"))
        Assert.False(Saved(setfile, "Empty").HasElements)
    End Sub

    ' Job: export (embed all scripts) from a script: linked script files are written into the set as
    ' embedded scripts, so the single file can be shared.
    <Fact>
    Public Sub ExportEmbedsLinkedScriptsInTheSetFile()
        Dim script As String = Path.Combine(folder, "Report.ps1")
        File.WriteAllText(script, "Get-Service | Export-Csv services.csv")
        Dim setfile As String = WriteSet("Linked.xml", Entry("Script", "Report", script))
        OpenSet(setfile)
        fx.TypeLine("$psplus.SolutionSets.CurrentSolutionSet.EmbedAllScripts($false)")
        Dim e = Saved(setfile, "Report")
        Assert.Equal("EmbeddedScript", e.Name.LocalName)
        Assert.Equal("Get-Service | Export-Csv services.csv", e.Element("Content").Value)
    End Sub

    ' Job: rename and delete entries; both are saved at once.
    <Fact>
    Public Sub RenamedAndDeletedEntriesAreSaved()
        Dim tvs = OpenSet()
        Choose(tvs, "Getting Started\Services", tvs.RenameToolStripMenuItem)
        EditLabel(tvs, "Running services")
        Choose(tvs, "Getting Started\Drives", tvs.DeleteToolStripMenuItem, Reply(DialogResult.Yes))
        Dim names = Saved(Path.Combine(folder, "GS.xml"), "Getting Started").Elements().Select(Function(x) CStr(x.Attribute("Name"))).Where(Function(x) x IsNot Nothing).ToArray()
        Assert.Equal(New String() {"Processes", "Running services", "Hello World"}, names)
    End Sub

    ' Job: rearrange entries: an entry cut from one folder and pasted into another is saved there.
    <Fact>
    Public Sub CutEntryIsPastedIntoAnotherFolder()
        Dim setfile As String = WriteSet("Move.xml", "<Folder Name=""A"">" & Entry("One-Liner", "Date", "Get-Date") & "</Folder><Folder Name=""B"" />")
        Dim tvs = OpenSet(setfile)
        Choose(tvs, "A\Date", tvs.CutToolStripMenuItem)
        Choose(tvs, "B", tvs.PasteToolStripMenuItem)
        Assert.Null(Saved(setfile, "A\Date"))
        Assert.Equal("Get-Date", Saved(setfile, "B\Date").Element("Content").Value)
    End Sub

    ' With check boxes shown, a save writes the checked entries with their folders, also when a
    ' later folder holds nothing checked.
    <Fact>
    Public Sub SaveWithCheckBoxesKeepsTheCheckedEntries()
        Dim setfile As String = WriteSet("Checked.xml", "<Folder Name=""A"">" & Entry("One-Liner", "Date", "Get-Date") & "</Folder><Folder Name=""B"">" & Entry("One-Liner", "Host", "Get-Host") & "</Folder>")
        Dim tvs = OpenSet(setfile)
        Dim checkedEntry = Node(tvs, "A\Date")
        fx.Ui(Sub()
                  tvs.TreeView1.CheckBoxes = True
                  checkedEntry.Checked = True
                  tvs.Save()
              End Sub)
        Assert.True(fx.Ui(Function() tvs.TreeView1.CheckBoxes))
        Assert.NotNull(Saved(setfile, "A\Date"))
        Assert.Null(Saved(setfile, "B"))
    End Sub

    ' Job: embed a linked script into the library, and save an embedded one out as a file again.
    <Fact>
    Public Sub EmbeddedScriptCanBeSavedOutAsAFileAgain()
        Dim script As String = Path.Combine(folder, "Clean.ps1")
        File.WriteAllText(script, "Remove-Item $env:TEMP -Recurse")
        Dim setfile As String = WriteSet("Embed.xml", Entry("Script", "Clean", script))
        Dim tvs = OpenSet(setfile)
        Choose(tvs, "Clean", tvs.CheckInToolStripMenuItem)
        File.Delete(script)
        Dim embedded = Saved(setfile, "Clean")
        Assert.Equal("EmbeddedScript", embedded.Name.LocalName)
        Assert.Equal("Remove-Item $env:TEMP -Recurse", embedded.Element("Content").Value)

        Choose(tvs, "Clean", tvs.EmbedScriptToolStripMenuItem)
        Assert.Equal("Remove-Item $env:TEMP -Recurse", File.ReadAllText(script))
        Dim linked = Saved(setfile, "Clean")
        Assert.Equal("Script", linked.Name.LocalName)
        Assert.Equal(script, linked.Element("Content").Value)
    End Sub

    ' Job: expand a library shortcut: loading a set registers each entry's shortcut word, and the
    ' word before the caret in a PowerShell editor becomes the entry's code on Ctrl+Space (a script
    ' file entry gives the file's text).
    <Fact>
    Public Sub ShortcutWordGivesTheEntrysCode()
        Dim script As String = Path.Combine(folder, "Top.ps1")
        File.WriteAllText(script, "Get-Process | Select-Object -First 5")
        Dim tvs = OpenSet(WriteSet("Short.xml", Entry("One-Liner", "Date", "Get-Date -Format s", "Shortcut=""now""") & Entry("Script", "Top", script, "Shortcut=""Top5""")))
        Dim ed = fx.NewEditor(Of PSP.PSEditorControl)(fx.App.ButtonItemNew)
        Dim expand = Function(word As String)
                         fx.Ui(Sub()
                                   ed.SyntaxEditorMain.Document.Text = word
                                   ed.SyntaxEditorMain.Caret.Offset = word.Length
                               End Sub)
                         fx.FocusKeys(ed.SyntaxEditorMain)
                         fx.PressKeys("ctrl+space")
                         Return fx.Ui(Function() ed.SyntaxEditorMain.Document.Text)
                     End Function
        Try
            Assert.Equal("Get-Date -Format s", expand("now"))
            Assert.Equal("Get-Process | Select-Object -First 5", expand("top5"))
            ' a shortcut changed in the entry's properties replaces the old word
            Choose(tvs, "Date", tvs.EditToolStripMenuItem, Sub(f)
                                                             CType(f, PSP.dlgProperties).txtShortcut.Text = "today"
                                                             CType(f, PSP.dlgProperties).btnOK.PerformClick()
                                                         End Sub)
            Assert.Equal("Get-Date -Format s", expand("today"))
            Assert.False(fx.Ui(Function() PSP.GlobalVars.QuickClickShortcutRef.ContainsKey("now")))
        Finally
            fx.CloseEditor(ed)
        End Try
    End Sub

    ' Job: e-mail a library entry (context menu): the entry's code goes as the body to the address
    ' typed in.
    <Fact>
    Public Sub EmailedEntryReachesTheMailServer()
        Dim tvs = OpenSet()
        Dim port As Integer
        Dim received = SharingTests.SmtpOnce(port)
        With PSP.GlobalVars.SMTPProvider
            .ServerName = "127.0.0.1" : .Port = port
        End With
        Choose(tvs, "Getting Started\Drives", tvs.ToolStripMenuItemEmail, TypeAddress)
        Assert.True(received.Wait(10000))
        Assert.Contains("RCPT TO:<you@example.org>", received.Result)
        Assert.Contains("Get-PSDrive -PSProvider FileSystem", received.Result)
    End Sub

    ' A missing set, a set already loaded and a file that does not follow solutionsetschema.xsd
    ' are refused when a script adds them ($psplus.SolutionSets.AddExisting gives the reason).
    <Fact>
    Public Sub SetsThatCannotBeLoadedAreRefused()
        OpenSet()
        Dim refused = Function(p As String) fx.TypeLine("$psplus.SolutionSets.AddExisting('" & p & "')").Replace(vbCrLf, "")
        Assert.Contains("does not exist", refused(Path.Combine(folder, "none.xml")))
        Assert.Contains("already loaded", refused(Path.Combine(folder, "GS.xml")))
        Assert.Contains("invalid", refused(WriteSet("Bad.xml", "<Folder><Bogus/></Folder>")))
        Dim count As Integer = fx.Ui(Function() library.NavigationPane1.Items.Count)
        fx.TypeLine("$psplus.SolutionSets.AddExisting('" & WriteSet("Good.xml", Entry("One-Liner", "Date", "Get-Date")) & "')")
        Assert.Equal(count + 1, fx.Ui(Function() library.NavigationPane1.Items.Count))
    End Sub

    ' The file's nesting is kept: an empty folder holds nothing, and an entry listed twice under
    ' the same parent (same GUID) appears once.
    <Fact>
    Public Sub LoadedTreeFollowsTheNestingOfTheFile()
        Dim twice As String = Entry("One-Liner", "Date", "Get-Date")
        Dim tvs = OpenSet(WriteSet("Nest.xml", "<Folder Name=""Empty"" /><Folder Name=""Full"">" & twice & twice & "</Folder>" & Entry("One-Liner", "Top", "1")))
        Assert.Equal(New String() {"Empty", "Full", "Top"}, fx.Ui(Function() tvs.TreeView1.Nodes.Cast(Of TreeNode).Select(Function(n) n.Text).ToArray()))
        Assert.Equal(0, Node(tvs, "Empty").Nodes.Count)
        Assert.Equal(1, Node(tvs, "Full").Nodes.Count)
    End Sub

    ' Find (the pane's tool bar) selects each match and asks whether to go on; No ends the search
    ' there. Nothing found is reported.
    <Fact>
    Public Sub FindStopsAtTheMatchWhereTheUserSaysNo()
        Dim tvs = OpenSet(WriteSet("Find.xml", "<Folder Name=""Tools"">" & Entry("One-Liner", "Clean tools", "1") & "</Folder>" & Entry("One-Liner", "Other", "Get-Tools")))
        Dim find = Function(text As String, answer As DialogResult) fx.Ui(Function()
                                                                             tvs.ToolStripTextBox1.Text = text
                                                                             Return RemoteTests.Answer(Sub() fx.Click(tvs.ToolStripButton9), Reply(answer))
                                                                         End Function)
        Assert.Equal(New String() {"Search"}, find("TOOLS", DialogResult.No).ToArray())
        Assert.Equal("Tools", fx.Ui(Function() tvs.TreeView1.SelectedNode.Text))
        Assert.Equal(New String() {"QuickClick Library Find"}, find("nowhere", DialogResult.OK).ToArray())
    End Sub

    ' Without a mail server, or when sending fails, the e-mail options page is opened.
    <Fact>
    Public Sub EmailFailuresAskForTheEmailSettings()
        Dim tvs = OpenSet()
        Dim options As Integer = 0
        Dim count As Action(Of Form) = Sub(f)
                                           If TypeOf f Is PSP.dlgGeneralOptions Then options += 1
                                           f.DialogResult = DialogResult.Cancel
                                       End Sub
        Dim seen = Choose(tvs, "Getting Started\Drives", tvs.ToolStripMenuItemEmail, Reply(DialogResult.OK), count)
        Assert.Equal("Email Configuration", seen(0))
        Assert.Equal(1, options)

        With PSP.GlobalVars.SMTPProvider
            .ServerName = "127.0.0.1" : .Port = SharingTests.FreePort()
        End With
        Choose(tvs, "Getting Started\Drives", tvs.ToolStripMenuItemEmail, TypeAddress, count, count)
        Assert.Equal(2, options)
    End Sub

    ' E-mailing an embedded script of another language (batch) leaves its Language as stored, so a
    ' later run still checks it out as a file instead of running it as PowerShell.
    <Fact>
    Public Sub EmailedBatchScriptKeepsItsLanguage()
        Dim tvs = OpenSet(WriteSet("Batch.xml", Entry("EmbeddedScript", "Hello", "@echo hello", "Language="".bat""")))
        With PSP.GlobalVars.SMTPProvider
            .ServerName = "127.0.0.1" : .Port = SharingTests.FreePort()
        End With
        Choose(tvs, "Hello", tvs.ToolStripMenuItemEmail, TypeAddress, Reply(DialogResult.Cancel), Reply(DialogResult.Cancel))
        Assert.Equal(".bat", fx.Ui(Function() CType(Node(tvs, "Hello").Tag, PSP.TreeEntry).Language))
    End Sub
End Class
