Imports DevComponents.DotNetBar

Public Class SystemExplorerTests
    Private Shared ReadOnly CloseIt As Action(Of Form) = Sub(f) f.Close()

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

    ''' <summary>Drops the pane list a test wrote, so the program's own start is not affected.</summary>
    Private Shared Sub ForgetPanes()
        File.Delete(Path.Combine(cGetFolder.GetAppFolder(PermissionCheck.PermissionChecker.FolderType.Settings), "systemexplorer.bin"))
    End Sub

    Private Shared Function Buttons(se As SystemExplorer) As String()
        Return se.NavigationPane1.Items.Cast(Of ButtonItem).Select(Function(b) b.Text).ToArray
    End Function

    ' Job: manage plug-in panels. A plug-in file loaded as a pane shows its tree; the pane list is
    ' written to systemexplorer.bin and a restart brings the same pane back. A second instance
    ' opens panes read-only and leaves the list alone.
    <Fact>
    Public Sub LoadedPaneIsRememberedAndRestored()
        Dim plugin As String = MyComputerCopy("Test Computer")
        Dim se As New SystemExplorer With {.firstInstance = True}
        se.LoadNewPane(plugin, "mycomputer", "mycomputer" & vbCrLf & plugin, True, False, True)
        Assert.Equal({"SQL Server", "Test Computer"}, Buttons(se))
        Dim tvs As UserControlSystemExplorer = se.NavSelectedPanel()
        Assert.Same(Panes(se).Single(), tvs)
        Assert.Equal({"Processes", "Services", "Drives", "Environment"}, tvs.AdvTreeObject.Nodes.Cast(Of DevComponents.AdvTree.Node).Select(Function(n) n.Text).ToArray)
        Assert.False(tvs.isReadOnly)

        Dim list As String = Path.Combine(cGetFolder.GetAppFolder(PermissionCheck.PermissionChecker.FolderType.Settings), "systemexplorer.bin")
        Dim se2 As New SystemExplorer With {.firstInstance = True}
        se2.LoadPreviousPanes()
        Assert.Contains("Test Computer", Buttons(se2))
        Assert.Contains(plugin, Panes(se2).Select(Function(p) p.FileName))

        Dim other As New SystemExplorer With {.firstInstance = False}
        Threading.Thread.Sleep(1100)
        other.LoadNewPane(plugin, "mycomputer", "", True, False, True)
        Assert.Equal({"SQL Server", "Test Computer (Read Only)"}, Buttons(other))
        Assert.True(Panes(other).Single().isReadOnly)
        Assert.True(File.GetLastWriteTimeUtc(list) < Date.UtcNow.AddSeconds(-1))
        ForgetPanes()
    End Sub

    ' A new plug-in is written with the defaults of a new configuration and loaded; a name that
    ' is already loaded is refused with a message; panes are found and removed by name.
    <Fact>
    Public Sub NewPluginIsWrittenAndNamesStayUnique()
        Dim dir As String = Path.GetDirectoryName(MyComputerCopy())
        Dim se As New SystemExplorer With {.firstInstance = True}
        Dim disks As String = Path.Combine(dir, "disks.xml")
        se.AddNewPanelAPI(disks, "Disks", "All disks")
        Assert.Equal({"SQL Server", "Disks"}, Buttons(se))
        Dim props As SystemExplorerProperties = GlobalTreeView.GetTreeViewPropertySystem(disks)
        Assert.Equal({"Disks", "1.0", "PowerShellPlus", "$PSPSystemExplorerError = $true"}, {props.Name, props.Version, props.Author, props.StartupScript})

        Dim seen = RemoteTests.Answer(Sub() se.AddNewPanelAPI(Path.Combine(dir, "other.xml"), " disks ", ""), CloseIt)
        Assert.Equal({"Solution Set Name Check"}, seen.ToArray)
        Assert.False(File.Exists(Path.Combine(dir, "other.xml")))
        Assert.Equal({"SQL Server", "Disks"}, Buttons(se))

        Assert.Throws(Of Reflection.TargetInvocationException)(Sub() se.GetType.GetMethod("selectItem").Invoke(se, {"Nope"}))
        se.RemovePanelByName("Disks")
        Assert.Equal({"SQL Server"}, Buttons(se))
        ForgetPanes()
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

    Private Shared Function Node(tvs As UserControlSystemExplorer, name As String) As DevComponents.AdvTree.Node
        Return SystemExplorer.findnode(tvs.AdvTreeObject.Nodes, name)
    End Function

    Private Shared Function TaskRows(tvs As UserControlSystemExplorer) As SystemTaskItem()
        Return tvs.DataGridViewXTask.Rows.Cast(Of DataGridViewRow).Select(Function(r) CType(r.Tag, SystemTaskItem)).ToArray
    End Function

    ' Job: create a new System Explorer task. A script file chosen for the selected folder becomes
    ' a task with the parameters its param block declares; it is stored in the plug-in's .bin
    ' file and listed again for that folder (only) when the plug-in is opened anew.
    <Fact>
    Public Sub TaskFromFileIsStoredForItsFolder()
        Dim plugin As String = MyComputerCopy()
        Dim script As String = Path.Combine(Path.GetDirectoryName(plugin), "show.ps1")
        File.WriteAllText(script, "param([string]$Name, [int]$Count = 5)" & vbCrLf & """$Name $Count""")
        Dim tvs = Shown(New UserControlSystemExplorer)
        tvs.Open(plugin)
        tvs.AdvTreeObject.SelectedNode = Node(tvs, "Processes")
        RemoteTests.Answer(Sub() RemoteTests.Click(tvs, "ScriptFromFileToolStripMenuItem_Click"),
                           ChooseFile(script),
                           Sub(f)
                               CType(f, FormNewTask).Taskname = "Show name"
                               CType(f, FormNewTask).ButtonOK.PerformClick()
                           End Sub)
        Assert.Equal({"Show name"}, TaskRows(tvs).Select(Function(t) t.Display).ToArray)

        Dim again = Shown(New UserControlSystemExplorer)
        again.Open(plugin)
        again.AdvTreeObject.SelectedNode = Node(again, "Processes")
        Dim task As SystemTaskItem = TaskRows(again).Single()
        Assert.Equal({"Show name", "Processes", CType(Node(again, "Processes").Tag, SystemNodeProperties).Key, "Name|X|string|X||X||Z|Count|X|int|X|5|X||Z|"},
                     {task.Display, task.Fullpath, task.FolderGUID, task.Parameter})
        Assert.Contains("""$Name $Count""", task.Script)
        again.AdvTreeObject.SelectedNode = Node(again, "Services")
        Assert.Empty(TaskRows(again))
    End Sub

    ' The parameters a task stores are read from the script's first param block: type (also after
    ' a [Parameter()] attribute, and array types), default (quoted text kept whole), braced
    ' names, none without a param block; given bindings go to the parameters in order.
    <Fact>
    Public Sub TaskParametersComeFromTheParamBlock()
        Dim plugin As String = MyComputerCopy()
        Dim tvs As New UserControlSystemExplorer
        tvs.Open(plugin)
        Dim params = Function(script As String, binding As String) As String
                         Dim file As String = Path.Combine(Path.GetDirectoryName(plugin), Guid.NewGuid().ToString("N") & ".ps1")
                         IO.File.WriteAllText(file, script)
                         Dim id As String = tvs.AddTaskFileAPI("t", "", file, binding)
                         Dim stored As String = tvs.ListTask("").Single(Function(t) t.GUID = id).Parameter
                         ' Names are trimmed where the command line is built.
                         Return String.Join("|Z|", stored.Split({"|Z|"}, StringSplitOptions.RemoveEmptyEntries).Select(Function(p) p.Split({"|X|"}, StringSplitOptions.None)).Select(Function(f) f(0).Trim & "," & f(1) & "," & f(2) & "," & f(3)))
                     End Function
        Assert.Equal("Name,string,,[ProcessName]|Z|List,string[],'a,b',x|Z|Plain,,,|Z|Flag,switch,$false,",
                     params("param(" & vbCrLf & "  [Parameter(Mandatory=$true)][string]$Name," & vbCrLf & "  [string[]]$List = 'a,b'," & vbCrLf & "  $Plain," & vbCrLf & "  [switch]$Flag = $false" & vbCrLf & ")" & vbCrLf & "$Name",
                            "[ProcessName],x"))
        Assert.Equal("my var,,,|Z|n,int,1,", params("param(${my var}, [int]$n = 1) $n", ""))
        Assert.Equal("", params("Get-Date", ""))
        Dim blank As String = Path.Combine(Path.GetDirectoryName(plugin), "blank.ps1")
        File.WriteAllText(blank, "  ")
        Assert.ThrowsAny(Of Exception)(Function() tvs.AddTaskFileAPI("t", "", blank, ""))
    End Sub

    ' A task's script edited in the editor is saved back through the System Explorer: the script
    ' is replaced in the task file; a new parameter opens the task dialog first; an unknown task
    ' is not changed; a read-only pane refuses with a message.
    <Fact>
    Public Sub EditedScriptIsSavedBackIntoTheTask()
        Dim plugin As String = MyComputerCopy()
        Dim script As String = Path.Combine(Path.GetDirectoryName(plugin), "t.ps1")
        File.WriteAllText(script, "param($a) $a")
        Dim se As New SystemExplorer With {.firstInstance = True}
        se.LoadNewPane(plugin, "mycomputer", "", True, False, True)
        Dim tvs As UserControlSystemExplorer = Panes(se).Single()
        Dim id As String = tvs.AddTaskFileAPI("T", "", script, "")
        Dim stored = Function()
                         Dim fresh As New UserControlSystemExplorer
                         fresh.Open(plugin)
                         Return fresh.ListTask("").Single()
                     End Function

        se.InsertScript(id, plugin.ToUpper, "param($a) ""new $a""")
        Assert.Equal("param($a) ""new $a""", stored().Script)

        Dim seen = RemoteTests.Answer(Sub() se.InsertScript(id, plugin, "param($a, [int]$b) $b"), Sub(f) CType(f, FormNewTask).ButtonOK.PerformClick())
        Assert.Equal(1, seen.Count)
        Assert.Equal({"param($a, [int]$b) $b", "a|X||X||X||Z|b|X|int|X||X||Z|"}, {stored().Script, stored().Parameter})

        Assert.False(tvs.InsertScript("{no-such-task}", "x"))
        tvs.isReadOnly = True
        seen = RemoteTests.Answer(Sub() se.InsertScript(id, plugin, "changed"), CloseIt)
        Assert.Equal({"Update Library"}, seen.ToArray)
        Assert.Equal("param($a, [int]$b) $b", stored().Script)
        ForgetPanes()
    End Sub

    ' Plug-in properties set through the object model reach the plug-in file.
    <Fact>
    Public Sub PluginPropertiesAreWrittenToTheFile()
        Dim plugin As String = MyComputerCopy()
        Dim tvs As New UserControlSystemExplorer
        tvs.Open(plugin)
        tvs.setPropertyAPI("Author", "Me")
        tvs.setPropertyAPI("StartupScript", "$PSPSystemExplorerError = $true")
        tvs.setPropertyAPI("Description", "Mine")
        Dim props As SystemExplorerProperties = GlobalTreeView.GetTreeViewPropertySystem(plugin)
        Assert.Equal({"Me", "$PSPSystemExplorerError = $true", "Mine"}, {props.Author, props.StartupScript, props.Description})
        Assert.Equal("$PSPSystemExplorerError = $true", CType(tvs.AdvTreeObject.Tag, SystemExplorerProperties).StartupScript)
    End Sub

    ' Job: configure a plug-in. The configuration dialog adds a folder through the folder wizard
    ' and saves the plug-in; the pane is rebuilt from the file and told to update its button. A
    ' folder that still has tasks cannot be deleted; one without tasks can.
    <Fact>
    Public Sub ConfigurationAddsFoldersAndKeepsFoldersWithTasks()
        Dim plugin As String = MyComputerCopy()
        Dim script As String = Path.Combine(Path.GetDirectoryName(plugin), "t.ps1")
        File.WriteAllText(script, "Get-Date")
        Dim tvs = Shown(New UserControlSystemExplorer)
        tvs.Open(plugin)
        tvs.AddTaskFileAPI("T", CType(Node(tvs, "Processes").Tag, SystemNodeProperties).Key, script, "")
        Dim updated As String = ""
        AddHandler tvs.eUpdatePane, Sub(sep, p) updated = sep.Name & "|" & p
        Dim config = Function(f As Form) CType(f, FormSystemExplorerConfiguration)

        RemoteTests.Answer(Sub() RemoteTests.Click(tvs, "ButtonItemConfiguration_Click"),
                           Sub(f) config(f).ButtonAddRoot.PerformClick(),
                           Sub(f)
                               Dim w = CType(f, FormSystemExplorerWizard)
                               w.TextBoxNodeName.Text = "Users"
                               w.TextBoxProcessScript.Text = "Get-LocalUser"
                               w.GetType.GetMethod("Wizard1_FinishButtonClick", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(w, {Nothing, New ComponentModel.CancelEventArgs})
                           End Sub,
                           Sub(f) config(f).ButtonOK.PerformClick())
        Assert.Equal({"Processes", "Services", "Drives", "Environment", "Users"}, tvs.AdvTreeObject.Nodes.Cast(Of DevComponents.AdvTree.Node).Select(Function(n) n.Text).ToArray)
        Assert.Equal("Get-LocalUser", CType(Node(tvs, "Users").Tag, SystemNodeProperties).Script)
        Assert.Equal("My Computer|" & plugin, updated)

        Dim delete = Sub(f As Form)
                         Dim c = config(f)
                         c.GetType.GetMethod("AdvTreeSetting_NodeMouseUp", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(c, {Nothing, New DevComponents.AdvTree.TreeNodeMouseEventArgs(c.AdvTreeSetting.SelectedNode, MouseButtons.Left, 1, 0, 0, 0)})
                         c.ButtonNodeDelete.PerformClick()
                     End Sub
        tvs.AdvTreeObject.SelectedNode = Node(tvs, "Processes")
        Dim seen = RemoteTests.Answer(Sub() RemoteTests.Click(tvs, "ButtonItemConfiguration_Click"),
                                      delete, Sub(f) f.DialogResult = DialogResult.Yes, CloseIt, Sub(f) config(f).ButtonOK.PerformClick())
        Assert.Equal("Remove folder", seen(2))
        tvs.AdvTreeObject.SelectedNode = Node(tvs, "Services")
        RemoteTests.Answer(Sub() RemoteTests.Click(tvs, "ButtonItemConfiguration_Click"),
                           delete, Sub(f) f.DialogResult = DialogResult.Yes, Sub(f) config(f).ButtonOK.PerformClick())
        Assert.Equal({"Processes", "Drives", "Environment", "Users"}, tvs.AdvTreeObject.Nodes.Cast(Of DevComponents.AdvTree.Node).Select(Function(n) n.Text).ToArray)
    End Sub

    ' Helpers on tasks: the task list is exported as XML and imported into another plug-in,
    ' replacing its tasks, and the import is saved to that plug-in's task file.
    <Fact>
    Public Sub TaskListIsExportedAndImportedAsXml()
        Dim plugin As String = MyComputerCopy()
        Dim script As String = Path.Combine(Path.GetDirectoryName(plugin), "t.ps1")
        File.WriteAllText(script, "param($Name) $Name")
        Dim tvs = Shown(New UserControlSystemExplorer)
        tvs.Open(plugin)
        tvs.AddTaskFileAPI("Exported", "{folder}", script, "[Name]")
        Dim export As String = Path.Combine(Path.GetDirectoryName(plugin), "tasks.xml")
        RemoteTests.Answer(Sub() RemoteTests.Click(tvs, "WriteToXMLToolStripMenuItem_Click"), ChooseFile(export))

        Dim other As String = MyComputerCopy()
        Dim target = Shown(New UserControlSystemExplorer)
        target.Open(other)
        target.AddTaskFileAPI("Old", "", script, "")
        RemoteTests.Answer(Sub() RemoteTests.Click(target, "ReadFromXMLToolStripMenuItem_Click"), ChooseFile(export))
        Dim reopened As New UserControlSystemExplorer
        reopened.Open(other)
        Dim task = reopened.ListTask("").Single()
        Assert.Equal({"Exported", "{folder}", "Name|X||X||X|[Name]|Z|"}, {task.Display, task.FolderGUID, task.Parameter})
    End Sub
End Class
