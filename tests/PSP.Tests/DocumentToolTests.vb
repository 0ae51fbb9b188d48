Imports System.Net
Imports System.Reflection
Imports DevComponents.AdvTree

' Documents, the script library, community scripts, System Explorer and the small tools of the
' main window, each started as the program starts it: its ribbon item, the library's context
' menu on a right-clicked node, or the console. Each test closes what it opened.
<Collection("App")>
Public Class DocumentToolTests
    Implements IDisposable

    Private ReadOnly fx As AppFixture
    Private ReadOnly app As PSPlusApp
    Private ReadOnly dir As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))

    Public Sub New(ByVal fixture As AppFixture)
        fx = fixture
        app = fixture.App
        Directory.CreateDirectory(dir)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If restoreLibrary IsNot Nothing Then restoreLibrary()
        Directory.Delete(dir, True)
    End Sub

    ' Shows again the tool window that was shown before a test showed the library.
    Private restoreLibrary As Action

    ''' <summary>
    ''' Runs act on the UI thread; each modal window it shows goes to the next step in turn (one
    ''' with no step left, or still open 10 s after its step, is closed). Returns, for each window,
    ''' its caption, and for a message box "caption: text".
    ''' </summary>
    Private Function Answer(ByVal act As Action, ByVal ParamArray steps() As Action(Of Form)) As List(Of String)
        Return fx.Ui(Function()
                         Dim seen As New List(Of String)
                         Dim handed As New Dictionary(Of Form, Date)
                         Dim queue As New Queue(Of Action(Of Form))(steps)
                         Dim t As New Timer With {.Interval = 50}
                         AddHandler t.Tick, Sub()
                                                Dim f = Application.OpenForms.Cast(Of Form).LastOrDefault(Function(x) x.Modal AndAlso x.Visible)
                                                If f Is Nothing Then Return
                                                If handed.ContainsKey(f) Then
                                                    If Date.Now.Subtract(handed(f)).TotalSeconds > 10 Then f.Close()
                                                    Return
                                                End If
                                                handed(f) = Date.Now
                                                Dim text = f.GetType().GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic)
                                                seen.Add(f.Text & If(text Is Nothing, "", ": " & CStr(text.GetValue(f))))
                                                Dim s As Action(Of Form) = If(queue.Count > 0, queue.Dequeue(), Sub(x As Form) x.Close())
                                                f.BeginInvoke(Sub() s(f))
                                            End Sub
                         t.Start()
                         Try
                             act()
                         Finally
                             t.Dispose()
                         End Try
                         Return seen
                     End Function)
    End Function

    Private Shared ReadOnly Reply As Func(Of DialogResult, Action(Of Form)) = Function(r) Sub(f) f.DialogResult = r

    ''' <summary>A step that waits (without blocking the window) until ready holds, then acts.</summary>
    Private Shared Function WhenReady(ByVal ready As Func(Of Form, Boolean), ByVal act As Action(Of Form)) As Action(Of Form)
        Dim stepper As Action(Of Form) = Nothing
        stepper = Sub(f)
                      If ready(f) Then
                          act(f)
                          Return
                      End If
                      Dim t As New Timer With {.Interval = 100}
                      AddHandler t.Tick, Sub()
                                             t.Dispose()
                                             stepper(f)
                                         End Sub
                      t.Start()
                  End Sub
        Return stepper
    End Function

    Private Function OpenDocument(ByVal name As String, ByVal text As String) As DevComponents.DotNetBar.DockContainerItem
        Dim file As String = Path.Combine(dir, name)
        IO.File.WriteAllText(file, text)
        Return fx.Ui(Function()
                         app.OpenFile(file)
                         Return app.BarMainApp.SelectedDockContainerItem
                     End Function)
    End Function

    ''' <summary>Closes the document's tab, dropping its changes.</summary>
    Private Sub CloseDocument(ByVal tab As DevComponents.DotNetBar.DockContainerItem)
        fx.Ui(Sub()
                  CType(tab.Control.Controls(0), UserControlEditorBase).SyntaxEditorMain.Document.Modified = False
                  app.BarMainApp.CloseDockTab(tab)
              End Sub)
    End Sub

    ''' <summary>Opens a solution set in the library (shown) and returns its pane.</summary>
    Private Function OpenSet(ByVal name As String, ByVal body As String) As TreeViewSelector
        Dim setfile As String = Path.Combine(dir, name & ".xml")
        IO.File.WriteAllText(setfile, "<?xml version=""1.0"" encoding=""utf-8""?><TreeView Name=""" & name & """>" & body & "</TreeView>")
        restoreLibrary = fx.ShowToolWindow(app.QuickClickLibrary)
        Return fx.Ui(Function()
                         app.QuickClickLibrary.LoadNewPane(setfile, name, name)
                         Return app.QuickClickLibrary.NavSelectedPanel()
                     End Function)
    End Function

    ''' <summary>Right-clicks the node's label, as the mouse does: the pane sets up and shows its menu.</summary>
    Private Sub RightClick(ByVal tvs As TreeViewSelector, ByVal node As TreeNode)
        node.EnsureVisible()
        Dim b = node.Bounds
        Dim e As New MouseEventArgs(MouseButtons.Right, 1, b.Left + 2, b.Top + b.Height \ 2, 0)
        For Each name As String In {"OnMouseDown", "OnMouseUp"}
            GetType(Control).GetMethod(name, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(tvs.TreeView1, {e})
        Next
    End Sub

    ' Job: the backup timer writes a modified document to the Backup folder and the document stays
    ' modified: its tab keeps the "*" and Close Tab asks to save it.
    <Fact>
    Public Sub BackupKeepsTheDocumentModifiedAndCloseAsks()
        Dim backup As String = Path.Combine(FolderFactory.GetFolder(FolderFactory.FolderType.Backup), "notes.txt")
        IO.File.Delete(backup)
        Dim tab = OpenDocument("notes.txt", "notes")
        fx.Ui(Sub() app._activeEdit.SelectedView.InsertText("more "))
        Dim timer As Integer() = fx.Ui(Function() New Integer() {app.TimerAutoSave.Interval, CInt(app.TimerAutoSave.Enabled)})
        fx.Ui(Sub()
                  app.TimerAutoSave.Interval = 100
                  app.TimerAutoSave.Enabled = True
              End Sub)
        Assert.True(AppFixture.Within(20, Function() IO.File.Exists(backup)))
        fx.Ui(Sub()
                  app.TimerAutoSave.Interval = timer(0)
                  app.TimerAutoSave.Enabled = CBool(timer(1))
              End Sub)
        Assert.Equal("more notes", IO.File.ReadAllText(backup))
        Assert.Equal("notes.txt*", fx.Ui(Function() tab.Text))

        Dim asked = Answer(Sub() fx.Click(app.ButtonItemTabClose), Reply(DialogResult.Cancel))
        Assert.StartsWith("Document changed", asked.Single())
        Assert.True(fx.Ui(Function() app.BarMainApp.Items.Contains(tab)))
        CloseDocument(tab)
        IO.File.Delete(backup)
    End Sub

    ' Job: Replace All (the ribbon's Replace) replaces every match and says how many.
    <Fact>
    Public Sub ReplaceAllSaysHowManyWereReplaced()
        Dim tab = OpenDocument("replace.ps1", "foo bar foo")
        fx.Click(app.ButtonItemReplace)
        Dim form = UserControlEditorBase.findReplaceForm
        Dim field = Function(name As String) CType(form.GetType().GetProperty(name, BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(form), Control)
        fx.Ui(Sub()
                  form.cbFind2.Text = "foo"
                  field("cbReplace1").Text = "baz"
              End Sub)
        Dim said = Answer(Sub() CType(field("cmdReplaceAll"), Button).PerformClick(), Reply(DialogResult.OK))
        Assert.EndsWith(": 2 occurrence(s) replaced.", said.Single())
        Assert.Equal("baz bar baz", fx.Ui(Function() app._activeEdit.Document.Text))
        fx.Ui(Sub() form.Hide())
        CloseDocument(tab)
    End Sub

    ' Job: a library entry takes the console's current line (Update From Console on the entry's
    ' context menu); the set is saved, so the change is there at the next start.
    <Fact>
    Public Sub UpdateFromConsoleIsSavedWithTheSet()
        Dim tvs = OpenSet("Upd", "<One-Liner Name=""Line""><Content><![CDATA[1]]></Content></One-Liner>")
        Dim line As String = "Get-Date -Year 2001"
        NativeAPI.Native.SendText(line)
        Assert.True(AppFixture.Within(20, Function() fx.ConsoleText.Contains(line)))
        Dim asked = Answer(Sub()
                               RightClick(tvs, tvs.TreeView1.Nodes(0))
                               tvs.UpdateFromConsoleToolStripMenuItem.PerformClick()
                               tvs.ContextMenuStrip1.Close()
                           End Sub, Reply(DialogResult.Yes))
        Assert.Single(asked)
        Assert.Contains("<![CDATA[" & line & "]]>", IO.File.ReadAllText(tvs.FileName))
        ' The typed line is taken back.
        NativeAPI.Native.SendText(ChrW(27))
        Assert.True(AppFixture.Within(10, Function() fx.Ui(Function()
                                                                Dim rest As String = Nothing
                                                                app.GetConsoleText(rest)
                                                                Return rest = ""
                                                            End Function)))
    End Sub

    ''' <summary>
    ''' Runs act with the community service (the stand-in server on a free local port, which the
    ''' program's client finds through PSP_COMMUNITY_URL) holding one script uploaded to it; act
    ''' gets the script's title and text.
    ''' </summary>
    Private Sub WithCommunityScript(ByVal act As Action(Of String, String))
        Dim port As Integer = FreePort()
        Dim exe As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "CommunityServer.exe")
        Dim server = Process.Start(New ProcessStartInfo("mono", """" & exe & """ --port=" & port) With {.UseShellExecute = False, .RedirectStandardOutput = True})
        Dim url As String = Environment.GetEnvironmentVariable("PSP_COMMUNITY_URL")
        Try
            server.StandardOutput.ReadLine() ' "listening on ..."
            Environment.SetEnvironmentVariable("PSP_COMMUNITY_URL", "http://127.0.0.1:" & port & "/")
            Dim title As String = "Get-Uptime" & Guid.NewGuid().ToString("N").Substring(0, 6)
            Dim script As String = "(Get-Date) - (Get-Process -Id $PID).StartTime"
            Using web As New WebClient
                web.UploadValues("http://127.0.0.1:" & port & "/upload", New Specialized.NameValueCollection From {{"username", "alice"}, {"key", "k"}, {"title", title}, {"description", "How long this session runs."}, {"script", script}})
            End Using
            act(title, script)
        Finally
            Environment.SetEnvironmentVariable("PSP_COMMUNITY_URL", url)
            server.Kill()
            server.WaitForExit()
        End Try
    End Sub

    ''' <summary>
    ''' The step for the Get Scripts window: once its search is done, notes the scripts listed,
    ''' checks the one of the title and presses Get.
    ''' </summary>
    Private Shared Function Take(ByVal title As String, ByVal listed As List(Of String)) As Action(Of Form)
        Return WhenReady(Function(f)
                             Dim g = CType(f, GetNetworkScripts)
                             Return g.ToolStripStatusLabelStatus.Text = "" AndAlso g.TreeViewScript.Nodes.Count > 0 AndAlso g.TreeViewScript.Nodes(0).Nodes.Count > 0
                         End Function,
                         Sub(f)
                             Dim g = CType(f, GetNetworkScripts)
                             For Each n As TreeNode In g.TreeViewScript.Nodes(0).Nodes
                                 listed.Add(n.Text)
                                 n.Checked = (n.Text = title & ".ps1")
                             Next
                             g.btnDownload.PerformClick()
                             If g.Visible Then g.Close()
                         End Sub)
    End Function

    ' Job: download a community script into a library folder ("Download Community Scripts..." on
    ' the folder's context menu): after the notice, the service's scripts are listed in the Get
    ' Scripts window, and the one taken there is added to the folder, blocked, and saved.
    <Fact>
    Public Sub CommunityScriptIsDownloadedIntoTheLibraryFolder()
        WithCommunityScript(Sub(title, script)
                                Dim tvs = OpenSet("Dl", "<Folder Name=""Downloads""></Folder>")
                                Dim folder As TreeNode = fx.Ui(Function() tvs.TreeView1.Nodes(0))
                                Dim listed As New List(Of String)
                                Dim seen = Answer(Sub()
                                                      RightClick(tvs, folder)
                                                      Assert.True(tvs.ToolStripMenuItemDownloadCommunityScript.Enabled)
                                                      tvs.ToolStripMenuItemDownloadCommunityScript.PerformClick()
                                                      tvs.ContextMenuStrip1.Close()
                                                  End Sub, Reply(DialogResult.OK), Take(title, listed))
                                Assert.Equal(2, seen.Count)
                                Assert.StartsWith("Download Community Scripts: Community scripts are written by other users", seen(0))
                                Assert.Contains(title & ".ps1", listed)
                                Dim added As TreeNode = fx.Ui(Function() folder.Nodes.Cast(Of TreeNode).Single())
                                fx.Ui(Sub() added.EndEdit(True))
                                Assert.Equal(title, added.Text)
                                Assert.Equal(script, CType(added.Tag, TreeEntry).Content)
                                Assert.EndsWith("*BLOCKED", CType(added.Tag, TreeEntry).Tags)
                                Assert.Contains(script, IO.File.ReadAllText(tvs.FileName))
                            End Sub)
    End Sub

    ' Job: download a community script into an editor (the ribbon's Download Scripts): the script
    ' taken in the Get Scripts window opens in a new editor tab.
    <Fact>
    Public Sub CommunityScriptOpensInAnEditor()
        WithCommunityScript(Sub(title, script)
                                Dim listed As New List(Of String)
                                Answer(Sub() fx.Click(app.ButtonItemDownloadScript), Take(title, listed))
                                Assert.Contains(title & ".ps1", listed)
                                Dim tab = fx.Ui(Function() app.BarMainApp.SelectedDockContainerItem)
                                Dim text As String = fx.Ui(Function() CType(tab.Control.Controls(0), UserControlEditorBase).SyntaxEditorMain.Document.Text)
                                CloseDocument(tab)
                                Assert.StartsWith(title & ".ps1", tab.Text)
                                ' The editor formats what it opens (indents inside brackets).
                                Dim bare = Function(t As String) System.Text.RegularExpressions.Regex.Replace(t, "\s", "")
                                Assert.Equal(bare(script), bare(text))
                            End Sub)
    End Sub

    Private Shared Function FreePort() As Integer
        Dim l As New Sockets.TcpListener(IPAddress.Loopback, 0)
        l.Start()
        FreePort = CType(l.LocalEndpoint, IPEndPoint).Port
        l.Stop()
    End Function

    ' Job: System Explorer's Drives folder (My Computer) lists the drives PowerShell reports.
    <Fact>
    Public Sub DrivesFolderListsTheDrivesPowerShellReports()
        Dim pane = fx.Ui(Function() app.SystemExplorer.NavigationPane1.Controls.OfType(Of DevComponents.DotNetBar.NavigationPanePanel).Select(Function(p) TryCast(p.Controls(0), UserControlSystemExplorer)).First(Function(t) t IsNot Nothing AndAlso CType(t.AdvTreeObject.Tag, SystemExplorerProperties).Name = "My Computer"))
        Dim drives As Node = fx.Ui(Function() SystemExplorer.findnode(pane.AdvTreeObject.Nodes, "Drives"))
        Dim expected = fx.TypeLine("(Get-PSDrive).Name -join '|'").Split({vbCrLf}, StringSplitOptions.None)(0).Split("|"c)
        Assert.Empty(Answer(Sub() drives.Expand()))
        Dim names = fx.Ui(Function() drives.Nodes.Cast(Of Node).Where(Function(n) CType(n.Tag, SystemNodeProperties)._Type = "Dynamic").Select(Function(n) n.Text).ToArray())
        Assert.Equal(expected.OrderBy(Function(n) n, StringComparer.Ordinal), names.OrderBy(Function(n) n, StringComparer.Ordinal))
    End Sub

    ' Job: the RegEx validator (ribbon) colours every match of the expression in the text.
    <Fact>
    Public Sub RegExValidatorColoursEveryMatch()
        Dim colours As New List(Of Drawing.Color)
        Dim found As String = Nothing
        Answer(Sub() fx.Click(app.ButtonItemRegExEval),
               Sub(f)
                   Dim d = CType(f, dlgRegExValidator)
                   d.TextBoxXRegEx.Text = "\d{3}"
                   d.RichTextBoxExValue.Text = "555 and 666"
                   d.ButtonXMatch.PerformClick()
                   found = d.TextBoxXMatchesFound.Text
                   For Each at As Integer In {0, 4, 8}
                       d.RichTextBoxExValue.Select(at, 3)
                       colours.Add(d.RichTextBoxExValue.SelectionColor)
                   Next
                   d.Close()
               End Sub)
        Assert.Equal("555" & Environment.NewLine & "666" & Environment.NewLine, found)
        Assert.Equal({Drawing.Color.Red.ToArgb, Drawing.Color.Black.ToArgb, Drawing.Color.Red.ToArgb}, colours.Select(Function(c) c.ToArgb))
    End Sub

    ' Job: Clone Parameters (ribbon) lists the functions of the session when its name list opens,
    ' and copies the parameter block of the one chosen.
    <Fact>
    Public Sub CloneParametersListsAndClonesAFunction()
        fx.TypeLine("function Get-CloneMe { param([string]$Path, [int]$Count) }")
        Dim names As String() = Nothing
        Dim shown As Boolean
        Dim block As String = Nothing
        Answer(Sub() fx.Click(app.ButtonItemCloneParams),
               Sub(f)
                   Dim d = CType(f, dlgCloneParam)
                   d.ComboBoxExType.SelectedIndex = 1
                   ' A click on the box's arrow, as the mouse gives it.
                   Dim arrow As New MouseEventArgs(MouseButtons.Left, 1, d.ComboBoxExName.Width - 6, d.ComboBoxExName.Height \ 2, 0)
                   For Each name As String In {"OnMouseDown", "OnMouseUp"}
                       GetType(Control).GetMethod(name, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(d.ComboBoxExName, {arrow})
                       Application.DoEvents()
                   Next
                   names = d.ComboBoxExName.Items.Cast(Of Object).Select(Function(o) o.ToString).ToArray()
                   ' The open list (Mono's list window of the box) is as tall as the names it shows.
                   Dim list = CType(GetType(ComboBox).GetField("listbox_ctrl", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(d.ComboBoxExName), Control)
                   shown = list.Visible AndAlso list.Height >= d.ComboBoxExName.ItemHeight * Math.Min(names.Length, d.ComboBoxExName.MaxDropDownItems)
                   d.ComboBoxExName.DroppedDown = False
                   d.ComboBoxExName.SelectedItem = "Get-CloneMe"
                   d.Clone_Button.PerformClick()
                   block = d.TextBoxXResult.Text
                   d.Close()
               End Sub)
        Assert.Contains("Get-CloneMe", names)
        Assert.True(shown)
        Assert.Contains("${Path}", block)
        Assert.Contains("[int]", block)
    End Sub

    ' Job: the Learning Center's search finds cmdlets and shows the page of the only hit; the
    ' topics hold the engine's core cmdlets too.
    <Fact>
    Public Sub LearningCenterSearchFindsACmdlet()
        ' The topic tree is filled from the cache the program builds after its start.
        Assert.True(AppFixture.Within(180, Function() PSP.Components.PlusHost.main.isIsenseInitialized))
        ' The pages are written into the help folder. In the whole run ToolsTests opens the
        ' Diagnose dialog before the program starts, which fixes that folder's path (for the
        ' PowerShell version not read yet); the program's first start then deletes the folder.
        Directory.CreateDirectory(GlobalVars._manpagesfolder)
        fx.Click(app.ButtonItemStartHelp)
        Dim help = fx.Ui(Function() app.helpform.WebHelp1)
        Assert.True(AppFixture.Within(60, Function() fx.Ui(Function() {"Get-Date", "ForEach-Object", "Invoke-Command"}.All(Function(c) help.TreeViewTopics.Nodes.Cast(Of TreeNode).Any(Function(g) g.Nodes.Cast(Of TreeNode).Any(Function(n) n.Text = c))))))
        fx.Ui(Sub()
                  help.TextBoxXSearch.Text = "Get-Date"
                  help.TextBoxXSearch.Focus()
              End Sub)
        fx.Press(help.TextBoxXSearch, Keys.Enter)
        Dim page As String = fx.Ui(Function() help.TextBoxPlain.Text)
        fx.Ui(Sub() app.helpform.Hide())
        Assert.StartsWith("Get-Date", page.TrimStart())
    End Sub

    ' A doubled space between the searched words makes no empty word, which every page name holds.
    <Fact>
    Public Sub LearningCenterSearchListsOnlyPagesWithTheWords()
        Directory.CreateDirectory(GlobalVars._manpagesfolder)
        For Each name As String In {"alphatopic", "betatopic", "gammatopic"}
            File.WriteAllText(Path.Combine(GlobalVars._manpagesfolder, name & ".htm"), "<html></html>")
        Next
        Dim page As String = File.ReadAllText(fx.Ui(Function() PSP.HelpPageGenerator.CreateSearchResult(New System.Data.DataTable(), "alphatopic  betatopic")))
        Assert.Contains("betatopic", page)
        Assert.DoesNotContain("gammatopic", page)
    End Sub

    ' Job: Free Tools (ribbon) opens the vendor's page; where no browser starts, the address is
    ' copied and the user told so.
    <Fact>
    Public Sub FreeToolsShowsTheAddress()
        Dim said = Answer(Sub() fx.Click(app.ButtonItemMelretroAD))
        Dim address As String = "https://www.toolvendor.example/productssolutions/freetools"
        Assert.Contains(address, said.Single())
        Assert.StartsWith(address, fx.Ui(Function() Clipboard.GetText()))
    End Sub
End Class
