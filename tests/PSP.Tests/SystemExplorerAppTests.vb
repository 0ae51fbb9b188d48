Imports DevComponents.AdvTree

' System Explorer panes in the running program: folder scripts run through the program's engine.
<Collection("App")>
Public Class SystemExplorerAppTests
    Private ReadOnly _app As AppFixture

    Public Sub New(ByVal app As AppFixture)
        _app = app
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

        Assert.Empty(_app.Ui(Function() RemoteTests.Answer(Sub()
                                                               tvs.AdvTreeObject.SelectedNode = env
                                                               RemoteTests.Click(tvs, "RefreshThisToolStripMenuItem_Click")
                                                           End Sub)))
        Assert.Equal(names, Children(env))
    End Sub

    Private Function ExpandedEnvironment(tvs As UserControlSystemExplorer) As Node
        Dim env As Node = _app.Ui(Function() SystemExplorer.findnode(tvs.AdvTreeObject.Nodes, "Environment"))
        If Children(env).Length = 0 Then _app.Ui(Function() RemoteTests.Answer(Sub() env.Expand()))
        Return env
    End Function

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
        Dim seen = _app.Ui(Function()
                               tvs.AddTaskFileAPI(taskName, CType(env.Tag, SystemNodeProperties).Key, script, "[Name]")
                               For Each n As Node In env.Nodes
                                   n.Checked = (n.Text = "HOME" OrElse n.Text = "PATH")
                               Next
                               tvs.AdvTreeObject.SelectedNode = env.Nodes.Cast(Of Node).First(Function(n) n.Text = "HOME")
                               tvs.selectSystemTaskItem(taskName)
                               Return RemoteTests.Answer(Sub() RemoteTests.Click(tvs, "ExecuteToolStripMenuItem_Click"), Sub(f) f.DialogResult = DialogResult.Yes)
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
        Dim text = _app.Ui(Function()
                               _app.App.CreateNewDocumentTab()
                               tvs.AdvTreeObject.SelectedNode = env
                               RemoteTests.Click(tvs, "InsertCmdletFragmentToolStripMenuItem_Click")
                               RemoteTests.Click(tvs, "InsertSelectScripttToolStripMenuItem_Click")
                               tvs.AdvTreeObject.SelectedNode = env.Nodes.Cast(Of Node).First(Function(n) n.Text = "HOME")
                               tvs.PropertyGridMain.SelectedGridItem = tvs.GetAllGridEntries(tvs.PropertyGridMain).Cast(Of GridItem).First(Function(g) g.Label = "Name")
                               RemoteTests.Click(tvs, "InsertSelectScripttToolStripMenuItem_Click")
                               Dim inserted As String = _app.App._activeEdit.Document.Text
                               _app.App._activeEdit.Document.Modified = False
                               _app.App.BarMainApp.CloseDockTab(_app.App.BarMainApp.SelectedDockContainerItem)
                               Return inserted
                           End Function)
        Assert.Contains("Get-ChildItem Env:" & vbLf & "$Environment = Get-ChildItem Env:" & vbLf & "$Environment = Get-ChildItem Env:| Where-Object {$_.Name -eq ""HOME""}" & vbLf, text.Replace(vbCrLf, vbLf))
    End Sub

    ' Helpers on objects: Check all / Clear all mark or unmark every object beside the selected
    ' one, and leave the folders alone.
    <Fact>
    Public Sub CheckAllAndClearAllMarkTheObjectsOfAFolder()
        Dim tvs = MyComputer()
        Dim env As Node = ExpandedEnvironment(tvs)
        Dim marks = Function(click As String) _app.Ui(Function()
                                                         tvs.AdvTreeObject.SelectedNode = env.Nodes.Cast(Of Node).First(Function(n) n.Text = "HOME")
                                                         RemoteTests.Click(tvs, click)
                                                         Return env.Nodes.Cast(Of Node).Select(Function(n) n.Checked).Distinct().ToArray
                                                     End Function)
        Assert.Equal({True}, marks("CheckAllNodeToolStripMenuItem_Click"))
        Assert.Equal({False}, marks("ClearAllNodeToolStripMenuItem_Click"))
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
        Dim seen = _app.Ui(Function()
                               Dim id As String = tvs.AddTaskFileAPI(taskName, CType(env.Tag, SystemNodeProperties).Key, script, "")
                               tvs.AdvTreeObject.SelectedNode = env.Nodes.Cast(Of Node).First(Function(n) n.Text = "HOME")
                               tvs.selectSystemTaskItem(taskName)
                               Dim asked = RemoteTests.Answer(Sub() RemoteTests.Click(tvs, "PropertyToolStripMenuItem_Click"),
                                                              Sub(f)
                                                                  Dim d = CType(f, FormNewTask)
                                                                  d.CheckBoxConfirm.Checked = False
                                                                  d.CheckBoxLog.Checked = False
                                                                  d.ButtonOK.PerformClick()
                                                              End Sub)
                               Dim stored = tvs.ListTask(CType(env.Tag, SystemNodeProperties).Key).Single(Function(t) t.GUID = id)
                               asked.Add(stored.Confirm & "/" & stored.Log)
                               tvs.selectSystemTaskItem(taskName)
                               asked.AddRange(RemoteTests.Answer(Sub() RemoteTests.Click(tvs, "ExecuteToolStripMenuItem_Click"),
                                                                 Sub(f)
                                                                     Dim grid = CType(f, FormSystemExplorerUserInput).DataGridViewXParameter
                                                                     grid.Rows(0).Cells(3).Value = "3"
                                                                     grid.Rows(1).Cells(3).Value = "it's"
                                                                     CType(f, FormSystemExplorerUserInput).ButtonOK.PerformClick()
                                                                 End Sub))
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
    ' back: the task keeps the editor's script and its parameters, and Save in the task's editor
    ' writes the changed script into the plug-in's task file.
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
        Dim task = _app.Ui(Function()
                               _app.App.CreateNewDocumentTab()
                               _app.App._activeEdit.Document.Text = "param($Who) ""Hi $Who"""
                               tvs.AdvTreeObject.SelectedNode = env
                               RemoteTests.Answer(Sub() RemoteTests.Click(tvs, "CurrentScriptToolStripMenuItem_Click"),
                                                  Sub(f)
                                                      CType(f, FormNewTask).Taskname = taskName
                                                      CType(f, FormNewTask).ButtonOK.PerformClick()
                                                  End Sub)
                               closeTab()
                               Return tvs.ListTask(key).Single(Function(t) t.Display = taskName)
                           End Function)
        Assert.Equal({"param($Who) ""Hi $Who""", "Who|X||X||X||Z|"}, {task.Script, task.Parameter})

        Dim saved = _app.Ui(Function()
                                tvs.selectSystemTaskItem(taskName)
                                RemoteTests.Click(tvs, "EditInEditorToolStripMenuItem_Click")
                                Dim opened As String = _app.App._activeEdit.Document.Text
                                _app.App._activeEdit.Document.Text = "param($Who) ""Bye $Who"""
                                _app.App.SaveCurrentDoc(False, "")
                                closeTab()
                                Return opened & "|" & tvs.ListTask(key).Single(Function(t) t.Display = taskName).Script
                            End Function)
        Assert.Equal("param($Who) ""Hi $Who""|param($Who) ""Bye $Who""", saved)
    End Sub
End Class
