' The library, snippet and e-mail jobs that end in the main window's console or editor.
<Collection("App")>
Public Class ScriptLibraryAppTests
    Implements IDisposable

    Private ReadOnly _app As AppFixture
    Private ReadOnly folder As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))

    Private ReadOnly _docs As List(Of DevComponents.DotNetBar.DockContainerItem)

    Public Sub New(ByVal app As AppFixture)
        _app = app
        Directory.CreateDirectory(folder)
        _docs = _app.Ui(Function() _app.App.BarMainApp.Items.OfType(Of DevComponents.DotNetBar.DockContainerItem).ToList())
    End Sub

    ' The documents the tests opened are closed.
    Public Sub Dispose() Implements IDisposable.Dispose
        _app.Ui(Sub()
                    For Each d In _app.App.BarMainApp.Items.OfType(Of DevComponents.DotNetBar.DockContainerItem).Where(Function(i) i.Control IsNot Nothing AndAlso i.Control.Controls.Count > 0 AndAlso TypeOf i.Control.Controls(0) Is PSP.UserControlEditorBase AndAlso Not CType(i.Control.Controls(0), PSP.UserControlEditorBase).SyntaxEditorMain.Document.Modified).Except(_docs).ToList()
                        _app.App.BarMainApp.CloseDockTab(d)
                    Next
                End Sub)
    End Sub

    Private Shared Sub WaitFor(ByVal condition As Func(Of Boolean))
        Dim until As Date = Date.Now.AddSeconds(30)
        While Not condition() AndAlso Date.Now < until
            Threading.Thread.Sleep(100)
        End While
    End Sub

    ''' <summary>Opens a set holding the given one-liner and embedded script in the program's library; returns its pane.</summary>
    Private Function OpenSet(ByVal oneLiner As String, ByVal script As String) As PSP.TreeViewSelector
        Dim setfile As String = Path.Combine(folder, "Run.xml")
        File.WriteAllText(setfile, "<?xml version=""1.0"" encoding=""utf-8""?><TreeView Name=""Run""><One-Liner Name=""Line""><Content><![CDATA[" & oneLiner & "]]></Content></One-Liner><EmbeddedScript Name=""Script""><Content><![CDATA[" & script & "]]></Content></EmbeddedScript></TreeView>")
        Return _app.Ui(Function()
                           _app.App.QuickClickLibrary.LoadNewPane(setfile, "Run", "Run")
                           Return _app.App.QuickClickLibrary.NavSelectedPanel()
                       End Function)
    End Function

    ''' <summary>Marks the editor's document unchanged (so closing the program asks nothing) and returns its text.</summary>
    Private Shared Function Unmodified(ByVal editor As PSP.UserControlEditorBase) As String
        editor.SyntaxEditorMain.Document.Modified = False
        Return editor.SyntaxEditorMain.Document.Text
    End Function

    ' Job: find a library entry. The Find strip's text box takes the words, and its Search
    ' button selects the first entry that holds them.
    <Fact>
    Public Sub FindStripSelectsTheEntryThatHoldsTheWords()
        Dim tvs = OpenSet("Get-Date", "Get-Location")
        Dim box = tvs.ToolStripTextBox1.TextBox
        Assert.True(_app.Ui(Function() box.Parent Is AppFixture.Tool(tvs.ToolStripTextBox1).Owner AndAlso box.Width > 0))
        _app.Ui(Sub() box.Text = "location")
        Dim asked = _app.Ui(Function() RemoteTests.Answer(Sub() AppFixture.Tool(tvs.ToolStripButton9).PerformClick(), Sub(f) f.DialogResult = DialogResult.No))
        Assert.Equal({"Search"}, asked.ToArray())
        Assert.Equal("Script", _app.Ui(Function() tvs.TreeView1.SelectedNode.Text))
    End Sub

    ' Job: run a library entry in the console (the pane's Execute button).
    <Fact>
    Public Sub LibraryEntryRunsInTheConsole()
        Dim tvs = OpenSet("'qc' + (6 * 7)", "1")
        _app.Ui(Sub()
                    tvs.TreeView1.SelectedNode = tvs.TreeView1.Nodes(0)
                    _app.Click(tvs.ToolStripButtonLocal)
                End Sub)
        WaitFor(Function() _app.ConsoleText.Contains("qc42"))
        Assert.Contains("qc42", _app.ConsoleText)
    End Sub

    ' A linked script whose name has an apostrophe (and no spaces) runs in the console.
    <Fact>
    Public Sub LinkedScriptWithAnApostropheRunsInTheConsole()
        Dim tvs = RemoteTests.LinkedScriptSet(_app, "lnk")
        _app.Ui(Sub() _app.Click(tvs.ToolStripButtonLocal))
        WaitFor(Function() _app.ConsoleText.Contains("lnk42"))
        Assert.Contains("lnk42", _app.ConsoleText)
    End Sub

    ' Job: run a library script that asks (Read-Host) from the pane's Execute button while an
    ' editor is in front: the name the user then types is the script's answer.
    <Fact>
    Public Sub ExecuteOverAnEditorTakesTheTypedAnswer()
        Dim script As String = Path.Combine(folder, "ask.ps1")
        File.WriteAllText(script, "$n = Read-Host ""Your name""; ""Hello, $n!""")
        Dim setfile As String = Path.Combine(folder, "Ask.xml")
        File.WriteAllText(setfile, "<?xml version=""1.0"" encoding=""utf-8""?><TreeView Name=""Ask""><Script Name=""Ask""><Content><![CDATA[" & script & "]]></Content></Script></TreeView>")
        Dim tvs = _app.Ui(Function()
                              _app.App.QuickClickLibrary.LoadNewPane(setfile, "Ask", "Ask")
                              Return _app.App.QuickClickLibrary.NavSelectedPanel()
                          End Function)
        Dim front As String = Path.Combine(folder, "front.ps1")
        File.WriteAllText(front, "")
        Dim ed = _app.OpenEditor(Of PSP.PSEditorControl)(front)
        Dim restore = _app.ShowToolWindow(_app.App.QuickClickLibrary)
        Try
            _app.FocusKeys(tvs.TreeView1)
            _app.Ui(Sub() tvs.TreeView1.SelectedNode = tvs.TreeView1.Nodes(0))
            _app.Click(tvs.ToolStripButtonLocal)
            WaitFor(Function() _app.ConsoleText.Contains("Your name:"))
            _app.TypeKeys("Ann")
            _app.PressKeys("Return")
            WaitFor(Function() _app.ConsoleText.Contains("Hello, "))
            Assert.Contains("Hello, Ann!", _app.ConsoleText)
        Finally
            restore()
            _app.CloseEditor(ed)
        End Try
    End Sub

    ' Job: run a library entry with Enter after hovering over it: its tooltip shows without taking
    ' the keyboard, and Enter runs the entry in the console.
    <Fact>
    Public Sub EnterRunsTheHoveredEntry()
        Dim tvs = OpenSet("'tip' + (6 * 7)", "1")
        Dim restore = _app.ShowToolWindow(_app.App.QuickClickLibrary)
        Try
            _app.Ui(Sub()
                        tvs.TreeView1.Focus()
                        tvs.TreeView1.SelectedNode = tvs.TreeView1.Nodes(0)
                    End Sub)
            ' The mouse rests on the entry: the tree's hover shows its tooltip.
            _app.RestPointerOn(tvs.TreeView1, _app.Ui(Function() tvs.TreeView1.Nodes(0).Bounds))
            _app.Ui(Sub() tvs.refreshTooltip(tvs.TreeView1.Nodes(0)))
            WaitFor(Function() _app.TreeTooltipShown)
            Assert.True(_app.TreeTooltipShown)
            _app.Press(tvs.TreeView1, Keys.Enter, ChrW(13))
            WaitFor(Function() _app.ConsoleText.Contains("tip42"))
            Assert.Contains("tip42", _app.ConsoleText)
            Assert.False(_app.TreeTooltipShown)
        Finally
            restore()
        End Try
    End Sub

    ' Job: arrange the library by drag and drop: an entry dropped onto another folder moves there
    ' (one copy) and the set is saved so.
    <Fact>
    Public Sub DroppedEntryMovesIntoTheFolder()
        Dim setfile As String = Path.Combine(folder, "Drag.xml")
        File.WriteAllText(setfile, "<?xml version=""1.0"" encoding=""utf-8""?><TreeView Name=""Drag""><Folder Name=""A""><One-Liner Name=""Line"" GUID=""" & Guid.NewGuid().ToString() & """><Content><![CDATA[1]]></Content></One-Liner></Folder><Folder Name=""B"" /></TreeView>")
        Dim restore = _app.ShowToolWindow(_app.App.QuickClickLibrary)
        Try
            Dim tree = _app.Ui(Function()
                                   _app.App.QuickClickLibrary.LoadNewPane(setfile, "Drag", "Drag")
                                   Dim tvs = _app.App.QuickClickLibrary.NavSelectedPanel()
                                   Dim t = tvs.TreeView1
                                   t.ExpandAll()
                                   Dim data As New DataObject
                                   data.SetData(t.Nodes(0).Nodes(0))
                                   ' The mouse rests on the middle of folder B, then the button is released.
                                   _app.PointAt(t, t.Nodes(1).Bounds)
                                   For Each name In {"OnDragEnter", "OnDragOver", "OnDragDrop"}
                                       GetType(Control).GetMethod(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(t, {New DragEventArgs(data, 0, Cursor.Position.X, Cursor.Position.Y, DragDropEffects.Move, DragDropEffects.Move)})
                                   Next
                                   Return t
                               End Function)
            Dim paths = _app.Ui(Function()
                                    Dim all As New List(Of String)
                                    Dim walk As Action(Of TreeNodeCollection) = Sub(nodes)
                                                                                    For Each n As TreeNode In nodes
                                                                                        all.Add(n.FullPath)
                                                                                        walk(n.Nodes)
                                                                                    Next
                                                                                End Sub
                                    walk(tree.Nodes)
                                    Return all.ToArray
                                End Function)
            Assert.Equal({"A", "B", "B\Line"}, paths)
            Dim saved As String = File.ReadAllText(setfile)
            Assert.Equal(1, saved.Split({"Name=""Line"""}, StringSplitOptions.None).Length - 1)
            Assert.True(saved.IndexOf("Name=""Line""") > saved.IndexOf("Name=""B"""))
        Finally
            restore()
        End Try
    End Sub

    ' Job: browse the snippet library after hovering over it: the folder's tooltip shows, the
    ' folder still expands to its subfolders, and Refresh lists the folders again.
    <Fact>
    Public Sub HoveredSnippetFolderExpandsAndRefreshes()
        Dim fv = _app.App.UserControlSnippets.FolderView1
        Dim editorFolders As String() = Directory.GetDirectories(Path.Combine(PSP.FolderFactory.GetFolder(PSP.FolderFactory.FolderType.SnippetUser), "EditorSnippets")).Select(Function(d) Path.GetFileName(d)).OrderBy(Function(n) n).ToArray
        Dim restore = _app.ShowToolWindow(_app.App.UserControlSnippets)
        Try
            _app.Ui(Sub() _app.App.UserControlSnippets.LoadSnippet())
            ' The mouse rests on the folder: the tree's hover shows its tooltip.
            _app.RestPointerOn(fv.TreeView1, _app.Ui(Function() fv.TreeView1.Nodes(0).Nodes("EditorSnippets").Bounds))
            _app.Ui(Sub() fv.refreshTooltip(fv.TreeView1.Nodes(0).Nodes("EditorSnippets")))
            WaitFor(Function() _app.TreeTooltipShown)
            Assert.True(_app.TreeTooltipShown)
            Dim children = Function() _app.Ui(Function() fv.TreeView1.Nodes(0).Nodes("EditorSnippets").Nodes.Cast(Of TreeNode).Select(Function(n) n.Text).OrderBy(Function(n) n).ToArray)
            _app.Ui(Sub() fv.TreeView1.Nodes(0).Nodes("EditorSnippets").Expand())
            Assert.False(_app.TreeTooltipShown)
            Assert.True(_app.Ui(Function() fv.TreeView1.Nodes(0).Nodes("EditorSnippets").IsExpanded))
            Assert.Equal(editorFolders, children())
            _app.Ui(Sub() fv.RefreshToolStripMenuItem.PerformClick())
            Assert.Equal(editorFolders, children())
        Finally
            restore()
        End Try
    End Sub

    ' Job: delete a snippet with the Delete key: once the user confirms, its file is gone and so is
    ' its node.
    <Fact>
    Public Sub DeleteKeyRemovesTheSnippet()
        Dim mine As String = Path.Combine(PSP.FolderFactory.GetFolder(PSP.FolderFactory.FolderType.SnippetUser), "EditorSnippets", "AppTestsDelete")
        Directory.CreateDirectory(mine)
        Dim file1 As String = Path.Combine(mine, "gone.snippet")
        File.WriteAllText(file1, "<?xml version=""1.0"" encoding=""utf-8""?><CodeSnippets xmlns=""http://schemas.microsoft.com/VisualStudio/2005/CodeSnippet""><CodeSnippet Format=""1.0.0""><Header><Title>Gone</Title></Header><Snippet><Code Language=""PowerShell""><![CDATA[1]]></Code></Snippet></CodeSnippet></CodeSnippets>")
        Dim fv = _app.App.UserControlSnippets.FolderView1
        Dim restore = _app.ShowToolWindow(_app.App.UserControlSnippets)
        Try
            Dim folderNode = _app.Ui(Function()
                                         _app.App.UserControlSnippets.LoadSnippet()
                                         Dim f = fv.TreeView1.Nodes(0).Nodes("EditorSnippets").Nodes("AppTestsDelete")
                                         fv.TreeView1.Focus()
                                         fv.TreeView1.SelectedNode = f.Nodes("Gone")
                                         Return f
                                     End Function)
            Dim seen = _app.Ui(Function() RemoteTests.Answer(Sub() _app.Press(fv.TreeView1, Keys.Delete), Sub(f) f.DialogResult = DialogResult.Yes))
            Assert.Equal({"Delete?"}, seen.ToArray)
            Assert.False(File.Exists(file1))
            Assert.Equal(0, _app.Ui(Function() folderNode.Nodes.Count))
        Finally
            Directory.Delete(mine, True)
            _app.Ui(Sub() _app.App.UserControlSnippets.LoadSnippet())
            restore()
        End Try
    End Sub

    ' Job: get scripts from a share (ribbon Get Scripts): the search lists the .ps1 and .psm1 files
    ' below the start path that the given owner (any case) owns, by folder, and Get opens the
    ' checked one in an editor.
    <Fact>
    Public Sub GetScriptsListsTheFolderAndOpensTheCheckedScript()
        Dim share As String = Path.Combine(folder, "share")
        Directory.CreateDirectory(Path.Combine(share, "sub"))
        File.WriteAllText(Path.Combine(share, "one.ps1"), "Get-Date")
        File.WriteAllText(Path.Combine(share, "sub", "two.ps1"), "Get-Process -Id $PID")
        File.WriteAllText(Path.Combine(share, "sub", "m.psm1"), "function m {}")
        File.WriteAllText(Path.Combine(share, "sub", "notes.txt"), "")
        Dim found As String = ""
        Dim paths As New List(Of String)
        Dim text = _app.Ui(Function()
                               RemoteTests.Answer(Sub() _app.Click(_app.App.ButtonItemGetScripts),
                                                  Sub(f)
                                                      Dim g = CType(f, PSP.GetNetworkScripts)
                                                      g.TextBoxXNetworkShareDir.Text = share
                                                      g.TextBoxXOwner.Text = Environment.UserName.ToUpper
                                                      g.btnSearch.PerformClick()
                                                      found = g.ToolStripStatusLabelCount.Text
                                                      Dim walk As Action(Of TreeNodeCollection) = Sub(nodes)
                                                                                                      For Each n As TreeNode In nodes
                                                                                                          paths.Add(n.FullPath.Substring(share.Length))
                                                                                                          walk(n.Nodes)
                                                                                                      Next
                                                                                                  End Sub
                                                      walk(g.TreeViewScript.Nodes)
                                                      g.TreeViewScript.Nodes(share).Nodes("sub").Nodes("two.ps1").Checked = True
                                                      g.btnDownload.PerformClick()
                                                  End Sub)
                               Return Unmodified(_app.App._ActiveEditor)
                           End Function)
        _app.Ui(Sub() _app.App.BarMainApp.CloseDockTab(_app.App.BarMainApp.SelectedDockContainerItem))
        Assert.Equal("Found: 3", found)
        Assert.Equal({"", "\one.ps1", "\sub", "\sub\two.ps1", "\sub\m.psm1"}, paths.ToArray)
        Assert.Equal("Get-Process -Id $PID", text)
    End Sub

    ' Job: put a library entry into an editor tab (Copy to Editor) to edit it there.
    <Fact>
    Public Sub LibraryScriptOpensInAnEditorTab()
        Dim tvs = OpenSet("1", "Get-Date; Get-Location")
        Dim text As String = _app.Ui(Function()
                                         tvs.TreeView1.SelectedNode = tvs.TreeView1.Nodes(1)
                                         tvs.CopyToEditorToolStripMenuItem.PerformClick()
                                         Return Unmodified(_app.App._ActiveEditor)
                                     End Function)
        Assert.Equal("Get-Date; Get-Location", text)
    End Sub

    ' Job: edit a library entry in an editor tab (Edit in Editor); Save (ribbon) writes the changed
    ' script back into the entry in the set's file.
    <Fact>
    Public Sub EntryEditedInTheEditorIsSavedBackIntoTheSet()
        Dim tvs = OpenSet("1", "Get-Date")
        _app.Ui(Sub()
                    tvs.TreeView1.SelectedNode = tvs.TreeView1.Nodes(1)
                    tvs.EditInEditorToolStripMenuItem.PerformClick()
                    _app.App._ActiveEditor.SyntaxEditorMain.Document.Text = "Get-Location"
                End Sub)
        _app.Click(_app.App.ButtonItemSaveFile)
        Assert.False(_app.Ui(Function() _app.App._ActiveEditor.SyntaxEditorMain.Document.Modified))
        Assert.Contains("<![CDATA[Get-Location]]>", File.ReadAllText(Path.Combine(folder, "Run.xml")))
    End Sub

    ' Job: insert a snippet from the snippet window (double-click) into the editor.
    <Fact>
    Public Sub DoubleClickedSnippetIsInsertedIntoTheEditor()
        Dim mine As String = Path.Combine(PSP.FolderFactory.GetFolder(PSP.FolderFactory.FolderType.SnippetUser), "EditorSnippets", "AppTests")
        Directory.CreateDirectory(mine)
        File.WriteAllText(Path.Combine(mine, "hello.snippet"), "<?xml version=""1.0"" encoding=""utf-8""?><CodeSnippets xmlns=""http://schemas.microsoft.com/VisualStudio/2005/CodeSnippet""><CodeSnippet Format=""1.0.0""><Header><Title>Hello</Title></Header><Snippet><Code Language=""PowerShell""><![CDATA[Write-Output 'hello snippet']]></Code></Snippet></CodeSnippet></CodeSnippets>")
        Dim text As String = _app.Ui(Function()
                                         Dim fv = _app.App.UserControlSnippets.FolderView1
                                         _app.Click(_app.App.ButtonItemNew)
                                         _app.Click(_app.App.UserControlSnippets.ToolStripButtonRefresh)
                                         Dim node = fv.TreeView1.Nodes(0).Nodes("EditorSnippets").Nodes("AppTests").Nodes("Hello")
                                         GetType(TreeView).GetMethod("OnNodeMouseDoubleClick", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(fv.TreeView1, {New TreeNodeMouseClickEventArgs(node, MouseButtons.Left, 2, 0, 0)})
                                         Return Unmodified(_app.App._ActiveEditor)
                                     End Function)
        Directory.Delete(mine, True)
        Assert.Contains("Write-Output 'hello snippet'", text)
    End Sub

    ' Job: e-mail the current script (ribbon button): the editor's text goes to the address typed in.
    <Fact>
    Public Sub EmailedScriptReachesTheMailServer()
        Dim port As Integer
        Dim received = SharingTests.SmtpOnce(port)
        Dim mailer = PSP.GlobalVars.SMTPProvider
        PSP.GlobalVars.SMTPProvider = New PSP.NotificationProvider With {.ServerName = "127.0.0.1", .Port = port, .SenderEmailAddress = "me@example.org", .Timeout = 10}
        Try
            _app.Ui(Sub()
                        _app.App.LoadTextInEditor("Get-Service -Name 'mailme'")
                        RemoteTests.Answer(Sub() _app.Click(_app.App.ButtonItemEmailScript), Sub(f)
                                                                                                  CType(f, PSP.FormInputBox).TextBoxInput.Text = "you@example.org"
                                                                                                  f.DialogResult = DialogResult.OK
                                                                                              End Sub)
                        Unmodified(_app.App._ActiveEditor)
                    End Sub)
            Assert.True(received.Wait(10000))
            Assert.Contains("RCPT TO:<you@example.org>", received.Result)
            Assert.Contains("Get-Service -Name 'mailme'", received.Result)
        Finally
            PSP.GlobalVars.SMTPProvider = mailer
        End Try
    End Sub
    ' Job: the script object model's solution sets ($psplus.SolutionSets): a set added from the
    ' console becomes the current one, can be saved as a copy, and is not added twice.
    <Fact>
    Public Sub ObjectModelAddsAndSavesSolutionSets()
        Dim setfile As String = Path.Combine(folder, "Api.xml")
        File.WriteAllText(setfile, "<?xml version=""1.0"" encoding=""utf-8""?><TreeView Name=""Api Set""><One-Liner Name=""Line""><Content><![CDATA[Get-Date]]></Content></One-Liner></TreeView>")
        _app.TypeLine("$psplus.SolutionSets.AddExisting('" & setfile & "')")
        Assert.StartsWith("Api Set", _app.TypeLine("$psplus.SolutionSets.CurrentSolutionSet.Name"))
        Dim copy As String = Path.Combine(folder, "Copy.xml")
        _app.TypeLine("$psplus.SolutionSets.CurrentSolutionSet.SaveAs('" & copy & "')")
        Assert.Contains("<![CDATA[Get-Date]]>", File.ReadAllText(copy))
        Assert.Contains("already loaded", _app.TypeLine("$psplus.SolutionSets.AddExisting('" & setfile & "')").Replace(vbCrLf, ""))
    End Sub
End Class
