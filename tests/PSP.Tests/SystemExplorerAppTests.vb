Imports DevComponents.AdvTree

' System Explorer panes in the running program: folder scripts run through the program's engine.
<Collection("App")>
Public Class SystemExplorerAppTests
    Implements IDisposable

    Private ReadOnly _app As AppFixture
    Private _restore As Action

    Public Sub New(ByVal app As AppFixture)
        _app = app
    End Sub

    ' The System Explorer window a test showed is put back.
    Public Sub Dispose() Implements IDisposable.Dispose
        If _restore IsNot Nothing Then _restore()
    End Sub

    Private Function MyComputer() As UserControlSystemExplorer
        Return _app.Ui(Function() SystemExplorerTests.Panes(_app.App.SystemExplorer).First(Function(p) CType(p.AdvTreeObject.Tag, SystemExplorerProperties).Name = "My Computer"))
    End Function

    Private Function Children(folder As Node) As String()
        Return _app.Ui(Function() folder.Nodes.Cast(Of Node).Where(Function(n) CType(n.Tag, SystemNodeProperties)._Type = "Dynamic").Select(Function(n) n.Text).ToArray)
    End Function

    ' Job: browse the System Explorer tree. Expanding a folder of the My Computer pane runs its
    ' script in the engine and lists the objects by the configured property, sorted; selecting
    ' one shows the object in the properties grid; a refresh lists them again without doubles.
    <Fact>
    Public Sub ExpandingAFolderListsTheObjectsItsScriptReturns()
        Dim tvs = MyComputer()
        Dim env As Node = _app.Ui(Function() SystemExplorer.findnode(tvs.AdvTreeObject.Nodes, "Environment"))
        Assert.Empty(_app.Ui(Function() RemoteTests.Answer(Sub() env.Expand())))
        Dim names = Children(env)
        Assert.Contains("HOME", names)
        Assert.Contains("PATH", names)
        Assert.Equal(names.OrderBy(Function(n) n, StringComparer.CurrentCulture).ToArray, names)

        Dim home As Node = _app.Ui(Function() env.Nodes.Cast(Of Node).First(Function(n) n.Text = "HOME"))
        _app.Ui(Sub() tvs.AdvTreeObject.SelectedNode = home)
        Dim shown = _app.Ui(Function() CType(tvs.PropertyGridMain.SelectedObject, System.Management.Automation.PSObject).Properties("Value").Value)
        Assert.Equal(Environment.GetEnvironmentVariable("HOME"), shown)

        ShowPane(tvs)
        Assert.Empty(_app.Ui(Function() RemoteTests.Answer(Sub()
                                                               RightClickNode(tvs, env)
                                                               tvs.RefreshToolStripMenuItem.PerformClick()
                                                           End Sub)))
        Assert.Equal(names, Children(env))
    End Sub

    ''' <summary>Shows the System Explorer window with the pane in front, as the user sees it (put back at the test's end).</summary>
    Private Sub ShowPane(tvs As UserControlSystemExplorer)
        _restore = _app.ShowToolWindow(_app.App.SystemExplorer)
        _app.Ui(Sub()
                    _app.App.SystemExplorer.NavigationPane1.SelectedPanel = CType(tvs.Parent, DevComponents.DotNetBar.NavigationPanePanel)
                    Application.DoEvents()
                End Sub)
    End Sub

    ''' <summary>The right mouse button pressed on the control at the middle of the area (client coordinates), as the control raises it.</summary>
    Private Shared Sub RightPress(c As Control, area As Drawing.Rectangle)
        GetType(Control).GetMethod("OnMouseDown", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(c, {New MouseEventArgs(MouseButtons.Right, 1, area.Left + area.Width \ 2, area.Top + area.Height \ 2, 0)})
    End Sub

    ''' <summary>A right click on the node: it is selected, and the tree's menu offers what fits it.</summary>
    Private Shared Sub RightClickNode(tvs As UserControlSystemExplorer, node As Node)
        ' The tree is scrolled to show the node, as the user does.
        Dim view = CType(GetType(AdvTree).GetField("View", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public).GetValue(tvs.AdvTreeObject), TreeView)
        view.TopNode = view.Nodes(0)
        node.EnsureVisible()
        Application.DoEvents()
        RightPress(view, node.Bounds)
        If tvs.AdvTreeObject.SelectedNode IsNot node Then Throw New InvalidOperationException("the right click at " & node.Bounds.ToString & " missed the node " & node.Text & " (tree " & view.Height & " high)")
    End Sub

    ''' <summary>A right click on the task's row: the task menu offers what fits the task and the checked objects.</summary>
    Private Shared Sub RightClickTask(tvs As UserControlSystemExplorer, name As String)
        Dim row = tvs.DataGridViewXTask.Rows.Cast(Of DataGridViewRow).First(Function(r) CType(r.Tag, SystemTaskItem).Display = name)
        RightPress(tvs.DataGridViewXTask, tvs.DataGridViewXTask.GetRowDisplayRectangle(row.Index, False))
    End Sub

    Private Function ExpandedEnvironment(tvs As UserControlSystemExplorer) As Node
        Dim env As Node = _app.Ui(Function() SystemExplorer.findnode(tvs.AdvTreeObject.Nodes, "Environment"))
        If Children(env).Length = 0 Then _app.Ui(Function() RemoteTests.Answer(Sub() env.Expand()))
        Return env
    End Function

    ' Job: browse the System Explorer tree after hovering over it: the folder's tooltip shows
    ' without taking the keyboard from the tree, and expanding the folder hides it and lists the
    ' objects.
    <Fact>
    Public Sub HoveredFolderShowsItsTooltipAndStillExpands()
        Dim tvs = MyComputer()
        Dim env As Node = ExpandedEnvironment(tvs)
        _app.Ui(Sub()
                    env.Collapse()
                    tvs.AdvTreeObject.Focus()
                End Sub)
        ' The mouse rests on the folder: the tree's hover shows its tooltip.
        _app.RestPointerOn(tvs.AdvTreeObject, _app.Ui(Function() env.Bounds))
        _app.Ui(Sub() tvs.refreshTooltip(env))
        Assert.True(AppFixture.Within(20, Function() _app.TreeTooltipShown))
        Assert.True(_app.Ui(Function() tvs.AdvTreeObject.ContainsFocus))
        Assert.Empty(_app.Ui(Function() RemoteTests.Answer(Sub() env.Expand())))
        Assert.False(_app.TreeTooltipShown)
        Assert.Contains("HOME", Children(env))
    End Sub

    ' Job: save a plug-in under a new name (Save As on the pane's menu): the plug-in and its task
    ' file are written there, and the pane works on the new file from then on.
    <Fact>
    Public Sub PluginSavedAsIsWrittenToTheNewFile()
        Dim plugin As String = SystemExplorerTests.MyComputerCopy("Saved Computer")
        Dim script As String = Path.Combine(Path.GetDirectoryName(plugin), "t.ps1")
        File.WriteAllText(script, "Get-Date")
        Dim target As String = Path.Combine(Path.GetDirectoryName(plugin), "copy.xml")
        Dim se = _app.App.SystemExplorer
        Dim fileName = _app.Ui(Function()
                                   RemoteTests.Answer(Sub() se.LoadPanelToolStripMenuItem.PerformClick(), SystemExplorerTests.ChooseFile(plugin))
                                   Dim tvs = se.NavSelectedPanel()
                                   tvs.AddTaskFileAPI("T", "", script, "")
                                   RemoteTests.Answer(Sub() se.SaveAsToolStripMenuItem.PerformClick(), SystemExplorerTests.ChooseFile(target))
                                   Dim saved As String = tvs.FileName
                                   se.RemovePanelByName("Saved Computer")
                                   Return saved
                               End Function)
        Assert.Equal(target, fileName)
        Assert.Equal(File.ReadAllText(plugin), File.ReadAllText(target))
        Assert.Equal(File.ReadAllBytes(Path.ChangeExtension(plugin, ".bin")), File.ReadAllBytes(Path.ChangeExtension(target, ".bin")))
    End Sub

    ' Job: run a System Explorer task on the checked objects. The task's parameter is bound to a
    ' property of each checked object; after the confirmation the script runs in the console
    ' once per checked object and its output goes to the task's log file.
    <Fact>
    Public Sub TaskRunsForTheCheckedObjectsIntoItsLog()
        Dim tvs = MyComputer()
        Dim env As Node = ExpandedEnvironment(tvs)
        Dim script As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".ps1")
        File.WriteAllText(script, "param([string]$Name) ""TASK:$Name""")
        Dim taskName As String = "Echo" & Guid.NewGuid().ToString("N").Substring(0, 6)
        Dim logs As String = cGetFolder.GetAppFolder(PermissionCheck.PermissionChecker.FolderType.SystemExplorerLog)
        ShowPane(tvs)
        Dim seen = _app.Ui(Function()
                               tvs.AddTaskFileAPI(taskName, CType(env.Tag, SystemNodeProperties).Key, script, "[Name]")
                               For Each n As Node In env.Nodes
                                   n.Checked = (n.Text = "HOME" OrElse n.Text = "PATH")
                               Next
                               RightClickNode(tvs, env.Nodes.Cast(Of Node).First(Function(n) n.Text = "HOME"))
                               RightClickTask(tvs, taskName)
                               Return RemoteTests.Answer(Sub() tvs.ExecuteToolStripMenuItem.PerformClick(), Sub(f) f.DialogResult = DialogResult.Yes)
                           End Function)
        Assert.Equal({"Confirm before execution"}, seen.ToArray)
        Dim log As String = File.ReadAllText(Directory.GetFiles(logs, taskName & "_*.log").Single())
        Assert.Contains("Task Name : " & taskName, log)
        Assert.Contains("TASK:HOME", log)
        Assert.Contains("TASK:PATH", log)
        Assert.DoesNotContain("TASK:USER", log)
    End Sub

    ' Helpers on objects: a folder's script, or a select statement for it, goes into the editor;
    ' for an object the statement is narrowed to the property chosen in the properties grid.
    <Fact>
    Public Sub FolderScriptsAreInsertedIntoTheEditor()
        Dim tvs = MyComputer()
        Dim env As Node = ExpandedEnvironment(tvs)
        ShowPane(tvs)
        Dim text = _app.Ui(Function()
                               _app.App.CreateNewDocumentTab()
                               Dim doc = _app.App._activeEdit.Document
                               Try
                                   RightClickNode(tvs, env)
                                   tvs.InsertCmdletFragmentToolStripMenuItem.PerformClick()
                                   tvs.InsertSelectScripttToolStripMenuItem.PerformClick()
                                   RightClickNode(tvs, env.Nodes.Cast(Of Node).First(Function(n) n.Text = "HOME"))
                                   tvs.PropertyGridMain.SelectedGridItem = tvs.GetAllGridEntries(tvs.PropertyGridMain).Cast(Of GridItem).First(Function(g) g.Label = "Name")
                                   tvs.InsertSelectScripttToolStripMenuItem.PerformClick()
                                   Return doc.Text
                               Finally
                                   doc.Modified = False
                                   _app.App.BarMainApp.CloseDockTab(_app.App.BarMainApp.SelectedDockContainerItem)
                               End Try
                           End Function)
        Assert.Contains("Get-ChildItem Env:" & vbLf & "$Environment = Get-ChildItem Env:" & vbLf & "$Environment = Get-ChildItem Env:| Where-Object {$_.Name -eq ""HOME""}" & vbLf, text.Replace(vbCrLf, vbLf))
    End Sub

    ' Helpers on objects: Check all / Clear all mark or unmark every object beside the selected
    ' one, and leave the folders alone.
    <Fact>
    Public Sub CheckAllAndClearAllMarkTheObjectsOfAFolder()
        Dim tvs = MyComputer()
        Dim env As Node = ExpandedEnvironment(tvs)
        Dim marks = Function(click As ToolStripMenuItem) _app.Ui(Function()
                                                                    RightClickNode(tvs, env.Nodes.Cast(Of Node).First(Function(n) n.Text = "HOME"))
                                                                    click.PerformClick()
                                                                    Return env.Nodes.Cast(Of Node).Select(Function(n) n.Checked).Distinct().ToArray
                                                                End Function)
        ShowPane(tvs)
        Assert.Equal({True}, marks(tvs.CheckAllNodeToolStripMenuItem))
        Assert.Equal({False}, marks(tvs.ClearAllNodeToolStripMenuItem))
        Assert.False(_app.Ui(Function() env.Checked))
    End Sub

    ' Task properties edited in the task dialog are stored; a task without bindings and without
    ' confirmation asks for its parameter values, runs once in the console with them (numbers
    ' bare, text quoted) and writes no log.
    <Fact>
    Public Sub EditedTaskAsksForItsValuesAndRunsInTheConsole()
        Dim tvs = MyComputer()
        Dim env As Node = ExpandedEnvironment(tvs)
        Dim script As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".ps1")
        File.WriteAllText(script, "param([int]$Count, [string]$Who) ""RUN:$($Count + 1):$Who""")
        Dim taskName As String = "Ask" & Guid.NewGuid().ToString("N").Substring(0, 6)
        Dim logs As String = cGetFolder.GetAppFolder(PermissionCheck.PermissionChecker.FolderType.SystemExplorerLog)
        ShowPane(tvs)
        Dim seen = _app.Ui(Function()
                               Dim id As String = tvs.AddTaskFileAPI(taskName, CType(env.Tag, SystemNodeProperties).Key, script, "")
                               Dim home As Node = env.Nodes.Cast(Of Node).First(Function(n) n.Text = "HOME")
                               home.Checked = True
                               RightClickNode(tvs, home)
                               RightClickTask(tvs, taskName)
                               Dim asked = RemoteTests.Answer(Sub() tvs.PropertyToolStripMenuItem.PerformClick(),
                                                              Sub(f)
                                                                  Dim d = CType(f, FormNewTask)
                                                                  d.CheckBoxConfirm.Checked = False
                                                                  d.CheckBoxLog.Checked = False
                                                                  d.ButtonOK.PerformClick()
                                                              End Sub)
                               Dim stored = tvs.ListTask(CType(env.Tag, SystemNodeProperties).Key).Single(Function(t) t.GUID = id)
                               asked.Add(stored.Confirm & "/" & stored.Log)
                               RightClickTask(tvs, taskName)
                               asked.AddRange(RemoteTests.Answer(Sub() tvs.ExecuteToolStripMenuItem.PerformClick(),
                                                                 Sub(f)
                                                                     Dim grid = CType(f, FormSystemExplorerUserInput).DataGridViewXParameter
                                                                     grid.Rows(0).Cells(3).Value = "3"
                                                                     grid.Rows(1).Cells(3).Value = "it's"
                                                                     CType(f, FormSystemExplorerUserInput).ButtonOK.PerformClick()
                                                                 End Sub))
                               home.Checked = False
                               Return asked
                           End Function)
        Assert.Equal({"System Explorer Folder Task", "false/false", "Specify required user values for parameters"}, seen.ToArray)
        Dim until As Date = Date.Now.AddSeconds(20)
        While Date.Now < until AndAlso Not _app.ConsoleText.Contains("RUN:4:it's")
            Threading.Thread.Sleep(200)
        End While
        Assert.Contains("RUN:4:it's", _app.ConsoleText)
        Assert.Empty(Directory.GetFiles(logs, taskName & "_*.log"))
    End Sub

    ' Job: create a task from the current editor, then edit its script in an editor and save it
    ' back: a blank task name is refused with a message and the dialog stays open for the name;
    ' the task keeps the editor's script and its parameters, and Save in the task's editor writes
    ' the changed script into the plug-in's task file (a new parameter opens the task dialog
    ' first).
    <Fact>
    Public Sub TaskFromTheEditorIsEditedAndSavedBack()
        Dim tvs = MyComputer()
        Dim env As Node = ExpandedEnvironment(tvs)
        Dim key As String = CType(env.Tag, SystemNodeProperties).Key
        Dim taskName As String = "Ed" & Guid.NewGuid().ToString("N").Substring(0, 6)
        Dim closeTab = Sub()
                           _app.App._activeEdit.Document.Modified = False
                           _app.App.BarMainApp.CloseDockTab(_app.App.BarMainApp.SelectedDockContainerItem)
                       End Sub
        Dim named = Function(name As String) New Action(Of Form)(Sub(f)
                                                                    CType(f, FormNewTask).Taskname = name
                                                                    CType(f, FormNewTask).ButtonOK.PerformClick()
                                                                End Sub)
        Dim asked As List(Of String) = Nothing
        ShowPane(tvs)
        Dim task = _app.Ui(Function()
                               _app.App.CreateNewDocumentTab()
                               _app.App._activeEdit.Document.Text = "param($Who) ""Hi $Who"""
                               RightClickNode(tvs, env)
                               asked = RemoteTests.Answer(Sub() tvs.AddCurrentScriptToolStripMenuItemToolStripMenuItem.PerformClick(), named(""), Sub(f) f.Close(), named(taskName))
                               closeTab()
                               Return tvs.ListTask(key).Single(Function(t) t.Display = taskName)
                           End Function)
        Assert.Equal({"System Explorer Folder Task", "Error", "System Explorer Folder Task"}, asked.ToArray)
        Assert.Equal({"param($Who) ""Hi $Who""", "Who|X||X||X||Z|"}, {task.Script, task.Parameter})

        Dim saved = _app.Ui(Function()
                                RightClickTask(tvs, taskName)
                                tvs.EditInEditorToolStripMenuItem.PerformClick()
                                Dim opened As String = _app.App._activeEdit.Document.Text
                                _app.App._activeEdit.Document.Text = "param($Who, [int]$Times) ""Bye $Who"""
                                asked = RemoteTests.Answer(Sub() _app.Click(_app.App.ButtonItemSaveFile), Sub(f) CType(f, FormNewTask).ButtonOK.PerformClick())
                                closeTab()
                                Dim stored = tvs.ListTask(key).Single(Function(t) t.Display = taskName)
                                Return {opened, stored.Script, stored.Parameter}
                            End Function)
        Assert.Equal({"System Explorer Folder Task"}, asked.ToArray)
        Assert.Equal({"param($Who) ""Hi $Who""", "param($Who, [int]$Times) ""Bye $Who""", "Who|X||X||X||Z|Times|X|int|X||X||Z|"}, saved)
    End Sub
End Class
