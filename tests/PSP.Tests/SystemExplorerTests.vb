Imports DevComponents.DotNetBar

' System Explorer plug-ins and their tasks, worked through the running main window's System
' Explorer (its menus, pane buttons and dialogs). Each test loads copies of the shipped My
' Computer plug-in as panes of its own and removes them again.
<Collection("App")>
Public Class SystemExplorerTests
    Implements IDisposable

    Private ReadOnly _app As AppFixture
    Private Shared ReadOnly CloseIt As Action(Of Form) = Sub(f) f.Close()

    Public Sub New(ByVal app As AppFixture)
        _app = app
    End Sub

    ' Panes a test left behind (after a failure) are removed, so the window is as it was.
    Public Sub Dispose() Implements IDisposable.Dispose
        _app.Ui(Sub()
                    For Each name In {"Test Computer", "Other Computer", "Disks"}
                        If Buttons(Explorer).Contains(name) Then Explorer.RemovePanelByName(name)
                    Next
                End Sub)
    End Sub

    ''' <summary>A copy of the shipped My Computer plug-in in a new temp folder.</summary>
    Friend Shared Function MyComputerCopy(Optional name As String = "My Computer") As String
        Dim dir As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        Dim target As String = Path.Combine(dir, "mycomputer.xml")
        Dim xml As String = File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Internal", "SystemExplorer", "mycomputer.xml"))
        File.WriteAllText(target, xml.Replace("Name=""My Computer""", "Name=""" & name & """"))
        Return target
    End Function

    Friend Shared Function Panes(se As SystemExplorer) As UserControlSystemExplorer()
        Return se.NavigationPane1.Controls.OfType(Of NavigationPanePanel).Select(Function(p) TryCast(p.Controls(0), UserControlSystemExplorer)).Where(Function(t) t IsNot Nothing).ToArray
    End Function

    Private Shared Function Buttons(se As SystemExplorer) As String()
        Return se.NavigationPane1.Items.Cast(Of ButtonItem).Select(Function(b) b.Text).ToArray
    End Function

    Private ReadOnly Property Explorer As SystemExplorer
        Get
            Return _app.App.SystemExplorer
        End Get
    End Property

    Private Shared ReadOnly Property PaneList As String
        Get
            Return Path.Combine(cGetFolder.GetAppFolder(PermissionCheck.PermissionChecker.FolderType.Settings), "systemexplorer.bin")
        End Get
    End Property

    ''' <summary>Add &gt; From File... on the System Explorer's menu, answered with the plug-in file; returns the pane then shown.</summary>
    Private Function Load(plugin As String, ParamArray more() As Action(Of Form)) As UserControlSystemExplorer
        RemoteTests.Answer(Sub() Explorer.LoadPanelToolStripMenuItem.PerformClick(), {ChooseFile(plugin)}.Concat(more).ToArray)
        Return Explorer.NavSelectedPanel()
    End Function

    ''' <summary>Remove on the right-click menu of the pane's button.</summary>
    Private Sub Remove(name As String)
        Explorer.Buttonhandler(Explorer.NavigationPane1.Items.Cast(Of ButtonItem).First(Function(b) b.Text = name), New MouseEventArgs(MouseButtons.Right, 1, 0, 0, 0))
        Explorer.ContextMenuSolutionsTree.Close()
        Explorer.ToolStripMenuItem1.PerformClick()
    End Sub

    Friend Shared Function Descendants(root As Control) As List(Of Control)
        Dim all As New List(Of Control)({root})
        Dim i As Integer = 0
        While i < all.Count
            all.AddRange(all(i).Controls.Cast(Of Control))
            i += 1
        End While
        Return all
    End Function

    ''' <summary>Answers a file dialog (as Mono shows it): types the full path and clicks Open or Save.</summary>
    Friend Shared Function ChooseFile(fullPath As String) As Action(Of Form)
        Return Sub(f)
                   Dim all = Descendants(f)
                   all.OfType(Of ComboBox).First(Function(c) c.GetType Is GetType(ComboBox) AndAlso c.DropDownStyle = ComboBoxStyle.DropDown).Text = fullPath
                   all.OfType(Of Button).First(Function(b) b.Text = "Open" OrElse b.Text = "Save").PerformClick()
               End Sub
    End Function

    ''' <summary>Shows the control in a form, as the program does, so its tree reports selections.</summary>
    Friend Shared Function Shown(Of T As Control)(c As T) As T
        Dim f As New Form
        c.Dock = DockStyle.Fill
        f.Controls.Add(c)
        f.Show()
        Application.DoEvents()
        Return c
    End Function

    ''' <summary>A left click on the node of a tree (the AdvTree replacement hands its inner view's mouse up on as NodeMouseUp).</summary>
    Private Shared Sub ClickNode(tree As DevComponents.AdvTree.AdvTree, node As DevComponents.AdvTree.Node)
        Dim view = CType(tree.GetType.GetField("View", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public).GetValue(tree), Control)
        Dim b As Drawing.Rectangle = node.Bounds
        GetType(Control).GetMethod("OnMouseUp", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(view, {New MouseEventArgs(MouseButtons.Left, 1, b.Left + 2, b.Top + b.Height \ 2, 0)})
    End Sub

    Private Shared Function Node(tvs As UserControlSystemExplorer, name As String) As DevComponents.AdvTree.Node
        Return SystemExplorer.findnode(tvs.AdvTreeObject.Nodes, name)
    End Function

    Private Shared Function Folders(tvs As UserControlSystemExplorer) As String()
        Return tvs.AdvTreeObject.Nodes.Cast(Of DevComponents.AdvTree.Node).Select(Function(n) n.Text).ToArray
    End Function

    Private Shared Function TaskRows(tvs As UserControlSystemExplorer) As SystemTaskItem()
        Return tvs.DataGridViewXTask.Rows.Cast(Of DataGridViewRow).Select(Function(r) CType(r.Tag, SystemTaskItem)).ToArray
    End Function

    ' Job: manage plug-in panels. A plug-in file loaded from the menu becomes a pane with its tree,
    ' and the pane list the next start loads names it; the same file is not loaded twice; Remove on
    ' the pane button's menu takes the pane away and out of the list.
    <Fact>
    Public Sub LoadedPluginIsListedForTheNextStartUntilRemoved()
        Dim plugin As String = MyComputerCopy("Test Computer")
        Dim listed = Function()
                         Using list As New StreamReader(New IO.Compression.GZipStream(File.OpenRead(PaneList), IO.Compression.CompressionMode.Decompress))
                             Return list.ReadToEnd().Contains(plugin)
                         End Using
                     End Function
        Dim shown = _app.Ui(Function()
                                Explorer.NavigationPane1.Items.Cast(Of ButtonItem).First(Function(b) b.Text = "My Computer").Checked = True
                                Dim tvs = Load(plugin)
                                Return {String.Join(",", Buttons(Explorer)), tvs.FileName, String.Join(",", Folders(tvs)), CStr(listed())}
                            End Function)
        Assert.Equal({"SQL Server,My Computer,Test Computer", plugin, "Processes,Services,Drives,Environment", "True"}, shown)

        Dim again = _app.Ui(Function() RemoteTests.Answer(Sub() Explorer.LoadPanelToolStripMenuItem.PerformClick(), ChooseFile(plugin), CloseIt))
        Assert.Equal({"Load System Explorer Set"}, again.Skip(1).ToArray)
        Assert.Equal({"SQL Server", "My Computer", "Test Computer"}, _app.Ui(Function() Buttons(Explorer)))

        _app.Ui(Sub() Remove("Test Computer"))
        Assert.Equal({"SQL Server", "My Computer"}, _app.Ui(Function() Buttons(Explorer)))
        Assert.False(listed())

        ' a pane loaded while an earlier button is selected comes right after that button
        _app.Ui(Sub() Explorer.NavigationPane1.Items.Cast(Of ButtonItem).First(Function(b) b.Text = "SQL Server").Checked = True)
        Assert.Equal({"SQL Server", "Test Computer", "My Computer"}, _app.Ui(Function()
                                                                         Load(plugin)
                                                                         Return Buttons(Explorer)
                                                                     End Function))
        _app.Ui(Sub() Remove("Test Computer"))

        ' a newer version of a loaded plug-in (10.0 after 9.0) offers to replace the older one; kept
        ' both, the older one is the one renamed with its version
        Dim versioned = Function(v As String)
                            Dim f As String = MyComputerCopy("Test Computer")
                            File.WriteAllText(f, File.ReadAllText(f).Replace("Version=""1.0""", "Version=""" & v & """"))
                            Return f
                        End Function
        Dim older As String = versioned("9.0"), newer As String = versioned("10.0")
        Dim kept = _app.Ui(Function()
                               Load(older)
                               Load(newer, Sub(f)
                                               CType(f, dlgCheckDuplicateFile).RadioButton2.Checked = True
                                               CType(f, dlgCheckDuplicateFile).OK_Button.PerformClick()
                                           End Sub)
                               Dim names = Buttons(Explorer).Where(Function(b) b.StartsWith("Test Computer")).ToArray
                               For Each b In names
                                   Remove(b)
                               Next
                               Return names
                           End Function)
        Assert.Equal({"Test Computer(9.0)", "Test Computer"}, kept)
    End Sub

    ' Job: create a new plug-in (Add > New... on the menu). The name asked for becomes a plug-in
    ' file with the defaults of a new configuration, saved where the user says and loaded as a
    ' pane; a name that is already loaded is refused with a message and nothing is written.
    <Fact>
    Public Sub NewPluginIsWrittenWithTheDefaultsAndNamesStayUnique()
        Dim dir As String = Path.GetDirectoryName(MyComputerCopy())
        Dim disks As String = Path.Combine(dir, "disks.xml")
        Dim named = Function(name As String) New Action(Of Form)(Sub(f)
                                                                    Descendants(f).OfType(Of TextBox).First().Text = name
                                                                    Descendants(f).OfType(Of Button).First(Function(b) b.Text = "OK").PerformClick()
                                                                End Sub)
        Dim seen = _app.Ui(Function() RemoteTests.Answer(Sub() Explorer.AddNewToolStripMenuItem.PerformClick(), named("Disks"), Sub(f) CType(f, FormSystemExplorerConfiguration).ButtonOK.PerformClick(), ChooseFile(disks)))
        Assert.Equal(3, seen.Count)
        Assert.Contains("Disks", _app.Ui(Function() Buttons(Explorer)))
        Dim props As SystemExplorerProperties = GlobalTreeView.GetTreeViewPropertySystem(disks)
        Assert.Equal({"Disks", "1.0", "PowerShellPlus", "$PSPSystemExplorerError = $true"}, {props.Name, props.Version, props.Author, props.StartupScript})

        seen = _app.Ui(Function() RemoteTests.Answer(Sub() Explorer.AddNewToolStripMenuItem.PerformClick(), named(" disks "), CloseIt))
        Assert.Equal("Solution Set Name Check", seen.Last)
        Assert.Equal(1, _app.Ui(Function() Buttons(Explorer).Count(Function(b) b = "Disks")))
        _app.Ui(Sub() Remove("Disks"))
    End Sub

    ' Job: create a new System Explorer task from a script file (Add Script From File... on the
    ' task list's menu). The task is stored for the selected folder with the parameters of the
    ' script's first param block (type also after an attribute, array types, quoted defaults kept
    ' whole, braced names) and listed again for that folder (only) when the plug-in is loaded
    ' anew.
    <Fact>
    Public Sub TaskFromFileIsStoredForItsFolderWithItsParameters()
        Dim plugin As String = MyComputerCopy("Test Computer")
        Dim script As String = Path.Combine(Path.GetDirectoryName(plugin), "show.ps1")
        File.WriteAllText(script, "param(" & vbCrLf & "  [Parameter(Mandatory=$true)][string]$Name," & vbCrLf & "  [string[]]$List = 'a,b'," & vbCrLf & "  $Plain," & vbCrLf & "  [switch]$Flag = $false," & vbCrLf & "  ${my var}," & vbCrLf & "  [int]$Count = 5" & vbCrLf & ")" & vbCrLf & """$Name $Count""")
        _app.Ui(Sub()
                                  Dim tvs = Load(plugin)
                                  tvs.AdvTreeObject.SelectedNode = Node(tvs, "Processes")
                                  RemoteTests.Answer(Sub() tvs.AddNewToolStripMenuItem.PerformClick(),
                                                     ChooseFile(script),
                                                     Sub(f)
                                                         CType(f, FormNewTask).Taskname = "Show name"
                                                         CType(f, FormNewTask).ButtonOK.PerformClick()
                                                     End Sub)
                                  Remove("Test Computer")
                              End Sub)

        Dim again = _app.Ui(Function()
                                Dim tvs = Load(plugin)
                                tvs.AdvTreeObject.SelectedNode = Node(tvs, "Processes")
                                Dim rows = TaskRows(tvs)
                                tvs.AdvTreeObject.SelectedNode = Node(tvs, "Services")
                                Dim others = TaskRows(tvs).Length
                                Dim key As String = CType(Node(tvs, "Processes").Tag, SystemNodeProperties).Key
                                Remove("Test Computer")
                                Return New With {.rows = rows, .others = others, .key = key}
                            End Function)
        Dim task As SystemTaskItem = again.rows.Single()
        Assert.Equal({"Show name", "Processes", again.key}, {task.Display, task.Fullpath, task.FolderGUID})
        Dim parameters = String.Join("|Z|", task.Parameter.Split({"|Z|"}, StringSplitOptions.RemoveEmptyEntries).Select(Function(p) p.Split({"|X|"}, StringSplitOptions.None)).Select(Function(f) f(0).Trim & "," & f(1) & "," & f(2) & "," & f(3)))
        Assert.Equal("Name,string,,|Z|List,string[],'a,b',|Z|Plain,,,|Z|Flag,switch,$false,|Z|my var,,,|Z|Count,int,5,", parameters)
        Assert.Contains("""$Name $Count""", task.Script)
        Assert.Equal(0, again.others)
    End Sub

    ' Job: configure a plug-in (the pane's Configuration button). A folder added through the
    ' folder wizard is saved in the plug-in file and shown in the pane; a folder that still has
    ' tasks cannot be deleted, one without tasks can.
    <Fact>
    Public Sub ConfigurationAddsFoldersAndKeepsFoldersWithTasks()
        Dim plugin As String = MyComputerCopy("Test Computer")
        Dim script As String = Path.Combine(Path.GetDirectoryName(plugin), "t.ps1")
        File.WriteAllText(script, "Get-Date")
        Dim config = Function(f As Form) CType(f, FormSystemExplorerConfiguration)
        Dim delete = Function(folder As String) New Action(Of Form)(Sub(f)
                                                                       Dim c = config(f)
                                                                       ClickNode(c.AdvTreeSetting, SystemExplorer.findnode(c.AdvTreeSetting.Nodes, folder))
                                                                       c.ButtonNodeDelete.PerformClick()
                                                                   End Sub)
        Dim result = _app.Ui(Function()
                                 Dim tvs = Load(plugin)
                                 tvs.AddTaskFileAPI("T", CType(Node(tvs, "Processes").Tag, SystemNodeProperties).Key, script, "")
                                 RemoteTests.Answer(Sub() _app.Click(tvs.ButtonItemConfiguration),
                                                    Sub(f) config(f).ButtonAddRoot.PerformClick(),
                                                    Sub(f)
                                                        Dim w = CType(f, FormSystemExplorerWizard)
                                                        w.TextBoxNodeName.Text = "Users"
                                                        w.TextBoxProcessScript.Text = "Get-LocalUser"
                                                        Dim finish = Descendants(w).OfType(Of Button).First(Function(b) b.Text = "Finish")
                                                        Dim nextPage = Descendants(w).OfType(Of Button).First(Function(b) b.Text.StartsWith("Next"))
                                                        While Not finish.Enabled AndAlso nextPage.Enabled
                                                            nextPage.PerformClick()
                                                        End While
                                                        finish.PerformClick()
                                                    End Sub,
                                                    Sub(f) config(f).ButtonOK.PerformClick())
                                 tvs = Explorer.NavSelectedPanel()
                                 Dim added = String.Join(",", Folders(tvs)) & "|" & CType(Node(tvs, "Users").Tag, SystemNodeProperties).Script
                                 Dim seen = RemoteTests.Answer(Sub() _app.Click(tvs.ButtonItemConfiguration),
                                                               delete("Processes"), Sub(f) f.DialogResult = DialogResult.Yes, CloseIt, delete("Services"), Sub(f) f.DialogResult = DialogResult.Yes, Sub(f) config(f).ButtonOK.PerformClick())
                                 tvs = Explorer.NavSelectedPanel()
                                 Dim left = String.Join(",", Folders(tvs))
                                 Remove("Test Computer")
                                 Return {added, CStr(seen.Where(Function(t) t = "Remove folder").Count), left}
                             End Function)
        Assert.Equal({"Processes,Services,Drives,Environment,Users|Get-LocalUser", "3", "Processes,Drives,Environment,Users"}, result)
        Assert.Contains("Get-LocalUser", File.ReadAllText(plugin))

        ' a configuration that cannot be saved (its folder is gone) says so and stays open
        Dim gone As String = MyComputerCopy("Test Computer")
        Dim failed = _app.Ui(Function()
                                 Dim tvs = Load(gone)
                                 Dim seen = RemoteTests.Answer(Sub() _app.Click(tvs.ButtonItemConfiguration),
                                                               Sub(f)
                                                                   Directory.Delete(Path.GetDirectoryName(gone), True)
                                                                   config(f).ButtonOK.PerformClick()
                                                               End Sub, CloseIt, CloseIt)
                                 Remove("Test Computer")
                                 Return seen
                             End Function)
        Assert.Equal({failed(0), "Save Error", failed(0)}, failed.ToArray)
    End Sub

    ' Helpers on tasks: the task list is exported as XML (Write to XML...) and imported into
    ' another plug-in (Read from XML...), replacing its tasks; the import is saved to that
    ' plug-in's task file.
    <Fact>
    Public Sub TaskListIsExportedAndImportedAsXml()
        Dim plugin As String = MyComputerCopy("Test Computer")
        Dim script As String = Path.Combine(Path.GetDirectoryName(plugin), "t.ps1")
        File.WriteAllText(script, "param($Name) $Name")
        Dim export As String = Path.Combine(Path.GetDirectoryName(plugin), "tasks.xml")
        Dim other As String = MyComputerCopy("Other Computer")
        Dim task = _app.Ui(Function()
                               Dim tvs = Load(plugin)
                               tvs.AddTaskFileAPI("Exported", "{folder}", script, "[Name]")
                               RemoteTests.Answer(Sub() tvs.WriteToXMLToolStripMenuItem.PerformClick(), ChooseFile(export))
                               Remove("Test Computer")
                               Dim target = Load(other)
                               target.AddTaskFileAPI("Old", "", script, "")
                               RemoteTests.Answer(Sub() target.ReadFromXMLToolStripMenuItem.PerformClick(), ChooseFile(export))
                               Remove("Other Computer")
                               Dim reopened = Load(other)
                               Dim stored = reopened.ListTask("").Single()
                               Remove("Other Computer")
                               Return stored
                           End Function)
        Assert.Equal({"Exported", "{folder}", "Name|X||X||X|[Name]|Z|"}, {task.Display, task.FolderGUID, task.Parameter})
    End Sub
End Class
