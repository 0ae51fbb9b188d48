Imports DevComponents.AdvTree

''' <summary>
''' What the SQL Explorer tests browse: two databases, each with a table of the same name (three
''' rows in the first, two in the second), made through this machine's PostgreSQL server (psql, as
''' this machine's user) and dropped at the end.
''' </summary>
Public Class SqlServerData
    Implements IDisposable

    Friend ReadOnly Databases As String()
    Friend ReadOnly Table As String

    Public Sub New()
        Dim id As String = "psp" & Guid.NewGuid().ToString("N").Substring(0, 8)
        Databases = {id & "_a", id & "_b"}
        Table = "t_" & id
        For Each d In Databases
            Psql("postgres", "CREATE DATABASE " & d)
        Next
        Psql(Databases(0), "CREATE TABLE " & Table & " (id int); INSERT INTO " & Table & " VALUES (1), (2), (3)")
        Psql(Databases(1), "CREATE TABLE " & Table & " (id int); INSERT INTO " & Table & " VALUES (1), (2)")
    End Sub

    Friend Shared Function Psql(database As String, sql As String) As String
        Dim psi As New ProcessStartInfo("psql", "-X -q -t -A -v ON_ERROR_STOP=1 -d " & database & " -c """ & sql & """") With {
            .UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True}
        Using p As Process = Process.Start(psi)
            Dim out As String = p.StandardOutput.ReadToEnd()
            Dim err As String = p.StandardError.ReadToEnd()
            p.WaitForExit()
            If p.ExitCode <> 0 Then Throw New InvalidOperationException("psql: " & err)
            Return out
        End Using
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each d In Databases
            Psql("postgres", "DROP DATABASE IF EXISTS " & d & " WITH (FORCE)")
        Next
    End Sub
End Class

' SQL Explorer, the System Explorer's "SQL Server" pane, in the running program: its servers are
' this machine's PostgreSQL server, reached through the sqlps stand-in (stubs/sqlps).
<Collection("App")>
Public Class SQLExplorerTests
    Implements IClassFixture(Of SqlServerData)

    Private ReadOnly _app As AppFixture
    Private ReadOnly _db As SqlServerData

    Public Sub New(app As AppFixture, db As SqlServerData)
        _app = app
        _db = db
    End Sub

    Private ReadOnly Property Pane As UserControlSQLExplorer
        Get
            Return _app.App.SystemExplorer.UserControlSQLExplorer1
        End Get
    End Property

    ''' <summary>Shows the SQL Server pane as its navigation button does; the returned action shows what was shown before.</summary>
    Private Function ShowPane() As Action
        Dim restore = _app.ShowToolWindow(_app.App.SystemExplorer)
        Dim before = _app.Ui(Function() _app.App.SystemExplorer.NavigationPane1.SelectedPanel)
        _app.Click(_app.App.SystemExplorer.ButtonItemSQLServer)
        Return Sub()
                   _app.Ui(Sub() _app.App.SystemExplorer.NavigationPane1.SelectedPanel = before)
                   restore()
               End Sub
    End Function

    Private Shared Function AllNodes(nodes As NodeCollection) As IEnumerable(Of Node)
        Return nodes.Cast(Of Node).SelectMany(Function(n) {n}.Concat(AllNodes(n.Nodes)))
    End Function

    Private Function Node(text As String) As Node
        Return _app.Ui(Function() AllNodes(Pane.AdvTreeObject.Nodes).FirstOrDefault(Function(n) n.Text = text))
    End Function

    Private Function Children(n As Node) As String()
        Return _app.Ui(Function() n.Nodes.Cast(Of Node).Select(Function(c) c.Text).ToArray)
    End Function

    ''' <summary>A click on the node, as the mouse gives it (the tree replacement's inner view hands it on).</summary>
    Private Sub ClickNode(n As Node)
        _app.Ui(Sub()
                    Pane.AdvTreeObject.SelectedNode = n
                    Dim view = CType(Pane.AdvTreeObject.GetType.GetField("View", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public).GetValue(Pane.AdvTreeObject), Control)
                    Dim b As Drawing.Rectangle = n.Bounds
                    Dim e As New MouseEventArgs(MouseButtons.Left, 1, b.Left + 2, b.Top + b.Height \ 2, 0)
                    For Each name In {"OnMouseDown", "OnMouseUp"}
                        GetType(Control).GetMethod(name, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(view, {e})
                    Next
                End Sub)
    End Sub

    Private Shared Function Server(instance As String) As Action(Of Form)
        Return Sub(f)
                   Dim w = CType(f, FormSQLServerWizard)
                   w.ServerInstance = instance
                   w.ButtonOK.PerformClick()
               End Sub
    End Function

    ''' <summary>Adds a server through the pane's Configuration button: Add Server, its dialog, OK.</summary>
    Private Function AddThroughConfiguration(instance As String) As List(Of String)
        Return _app.Ui(Function() RemoteTests.Answer(Sub() _app.Click(Pane.ButtonItemConfiguration),
                                                     Sub(f) CType(f, FormSQLExplorerConfiguration).UserControlSQLExplorerSetup1.ButtonAddServer.PerformClick(),
                                                     Server(instance),
                                                     Sub(f) CType(f, FormSQLExplorerConfiguration).ButtonOK.PerformClick()))
    End Function

    ''' <summary>The server localhost\DEFAULT in the pane, added through Configuration where it is not yet.</summary>
    Private Function MachineServer() As Node
        If Node("localhost\DEFAULT") Is Nothing Then AddThroughConfiguration("localhost\DEFAULT")
        Return Node("localhost\DEFAULT")
    End Function

    ''' <summary>Selects the server as a click does and clicks Connect; returns the captions of the dialogs that came up, with their texts in shown.</summary>
    Private Function Connect(n As Node, Optional shown As List(Of String) = Nothing) As List(Of String)
        ClickNode(n)
        Assert.True(_app.Ui(Function() Pane.ButtonItemConnect.Enabled))
        Dim read As Action(Of Form) = Sub(f)
                                          ' Mono's message box keeps its text in a field of its own.
                                          If shown IsNot Nothing Then shown.Add(String.Join(" ", f.GetType.GetFields(Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Where(Function(x) x.FieldType Is GetType(String)).Select(Function(x) CStr(x.GetValue(f)))))
                                          f.Close()
                                      End Sub
        Return _app.Ui(Function() RemoteTests.Answer(Sub()
                                                         _app.Click(Pane.ButtonItemConnect)
                                                         ' Messages are posted from the pane's runspace thread.
                                                         Dim wait As Date = Date.Now.AddSeconds(2)
                                                         While Date.Now < wait
                                                             Application.DoEvents()
                                                             Threading.Thread.Sleep(20)
                                                         End While
                                                     End Sub, read, read, read))
    End Function

    Private Function Connected(n As Node) As Boolean
        Return _app.Ui(Function() CType(n.Tag, SQLServerNodeProperties)._connected)
    End Function

    Private Function ConnectedMachineServer() As Node
        Dim n As Node = MachineServer()
        If Not Connected(n) Then Connect(n)
        Return n
    End Function

    Private Function Expand(n As Node) As String()
        Assert.Empty(_app.Ui(Function() RemoteTests.Answer(Sub() n.Expand())))
        Return Children(n)
    End Function

    Private Function Child(n As Node, text As String) As Node
        Return _app.Ui(Function() n.Nodes.Cast(Of Node).Single(Function(c) c.Text = text))
    End Function

    ''' <summary>The test table's node in the database, the folders on the way expanded.</summary>
    Private Function TableNode(database As String) As Node
        Dim n As Node = ConnectedMachineServer()
        For Each name In {"Databases", database, "Tables"}
            If _app.Ui(Function() n.Nodes.Count) = 0 Then Expand(n)
            n = Child(n, name)
        Next
        If _app.Ui(Function() n.Nodes.Count) = 0 Then Expand(n)
        Return Child(n, "public." & _db.Table)
    End Function

    ''' <summary>
    ''' The task's row is pressed with the right button and the item taken from its menu (on the UI
    ''' thread), its windows handed to answer; returns their titles and texts.
    ''' </summary>
    Private Function OnTaskRow(taskName As String, item As ToolStripMenuItem, answer As Action(Of Form)) As List(Of String)
        Dim row As Integer = Pane.DataGridViewXTask.Rows.Cast(Of DataGridViewRow).First(Function(r) CStr(r.Cells(1).Value) = taskName).Index
        Dim b As Drawing.Rectangle = Pane.DataGridViewXTask.GetRowDisplayRectangle(row, True)
        GetType(Control).GetMethod("OnMouseDown", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(Pane.DataGridViewXTask, {New MouseEventArgs(MouseButtons.Right, 1, b.Left + 40, b.Top + b.Height \ 2, 0)})
        Return RemoteTests.Answer(Sub() item.PerformClick(), answer)
    End Function

    ' Job: add SQL servers in the welcome wizard. A server for this machine added on the wizard's
    ' SQL page (Add Server, then Finish) shows in the pane, which is set up on the explorer file.
    <Fact>
    Public Sub ServerAddedInTheWelcomeWizardShowsInThePane()
        Dim instance As String = Net.Dns.GetHostName() & "\DEFAULT"
        Dim restore = ShowPane()
        Try
            Dim press = Sub(w As WizardForm, text As String) SystemExplorerTests.Descendants(w).OfType(Of Button).First(Function(b) b.Text = text AndAlso b.Visible).PerformClick()
            Dim seen = _app.Ui(Function() RemoteTests.Answer(Sub() _app.Click(_app.App.ButtonItemWelcomeWizard),
                                                             Sub(f)
                                                                 Dim w = CType(f, WizardForm)
                                                                 While Not w.WizardPageSQL.Visible
                                                                     press(w, "Next >")
                                                                 End While
                                                                 w.ButtonAddServer.PerformClick()
                                                             End Sub,
                                                             Server(instance),
                                                             Sub(f)
                                                                 Dim w = CType(f, WizardForm)
                                                                 While Not w.WizardPageFinish.Visible
                                                                     press(w, "Next >")
                                                                 End While
                                                                 press(w, "Finish")
                                                             End Sub))
            Assert.Equal({"Welcome", "SQL Server Configuration", "Welcome"}, seen.ToArray)
            Dim n As Node = Node(instance)
            Assert.NotNull(n)
            Assert.Equal(instance, _app.Ui(Function() CType(n.Tag, SQLServerNodeProperties).ServerInstance))
            Assert.True(_app.Ui(Function() Pane.Enabled AndAlso Pane.ButtonItemConnect.Enabled))
        Finally
            restore()
        End Try
    End Sub

    ' The two starts of SQLExplorerRestartTests, each in a runner of its own: the first adds this
    ' machine's server in the welcome wizard and ends with File > Exit; on the next start the pane
    ' is enabled with that server, which connects.
    <ExitScenarioFact>
    Public Sub AddsTheServerInTheWizardAndExits()
        ServerAddedInTheWelcomeWizardShowsInThePane()
        UserSettingValues.SetUserSettingBoolean(UserSettingValues.settingprops.ShowExecuteWarning, False)
        _app.Click(_app.App.ButtonItemExit)
        Assert.True(_app.Ended(60))
    End Sub

    <ExitScenarioFact>
    Public Sub FindsTheServerAfterTheRestartAndConnects()
        Dim restore = ShowPane()
        Try
            Dim n As Node = Node(Net.Dns.GetHostName() & "\DEFAULT")
            Assert.NotNull(n)
            Assert.True(_app.Ui(Function() Pane.Enabled))
            Assert.Empty(Connect(n))
            Assert.True(Connected(n))
        Finally
            restore()
        End Try
    End Sub

    ' Job: add SQL servers through the pane's Configuration button: a server added there shows in
    ' the pane and is saved to the explorer file, also on a pane that the welcome wizard, closed
    ' without Finish, did not set up.
    <Fact>
    Public Sub ServerAddedThroughConfigurationShowsInThePane()
        Dim restore = ShowPane()
        Try
            Dim n As Node = MachineServer()
            Assert.NotNull(n)
            Assert.Contains("serverinstance=""localhost\DEFAULT""", File.ReadAllText(_app.Ui(Function() Pane.FileName)))
        Finally
            restore()
        End Try
    End Sub

    ' Job: configure the SQL Explorer. When the explorer file cannot be written (a folder stands
    ' in its place), OK says the file could not be saved and the dialog stays open.
    <Fact>
    Public Sub OkReportsAnExplorerFileThatCannotBeSaved()
        Dim restore = ShowPane()
        MachineServer()
        Dim explorerFile As String = _app.Ui(Function() Pane.FileName)
        Try
            Dim seen = _app.Ui(Function() RemoteTests.Answer(Sub() _app.Click(Pane.ButtonItemConfiguration),
                                                             Sub(f)
                                                                 ' The dialog has read the file; now it cannot be written.
                                                                 File.Move(explorerFile, explorerFile & ".aside")
                                                                 Directory.CreateDirectory(explorerFile)
                                                                 CType(f, FormSQLExplorerConfiguration).ButtonOK.PerformClick()
                                                             End Sub,
                                                             Sub(f) f.Close(),
                                                             Sub(f) f.Close()))
            Assert.Equal({"SQL Servers Configuration", "Save Error", "SQL Servers Configuration"}, seen.ToArray)
        Finally
            If Directory.Exists(explorerFile) Then
                Directory.Delete(explorerFile)
                File.Move(explorerFile & ".aside", explorerFile)
            End If
            restore()
        End Try
    End Sub

    ' Job: connect SQL servers. Connect maps the server's drive (in the pane's runspace and the
    ' console's) and shows the server the drive reads in the properties grid.
    <Fact>
    Public Sub ConnectMapsTheServersDrive()
        Dim restore = ShowPane()
        Try
            Dim n As Node = MachineServer()
            If Connected(n) Then
                ClickNode(n)
                _app.Click(Pane.ButtonItemDisconnect)
            End If
            Assert.Empty(Connect(n))
            Assert.True(Connected(n))
            Dim shown = _app.Ui(Function() CType(Pane.PropertyGridMain.SelectedObject, System.Management.Automation.PSObject).Properties("VersionString").Value)
            Assert.Equal(SqlServerData.Psql("postgres", "SHOW server_version").Trim(), shown)
            Assert.Contains("True", _app.TypeLine("Test-Path localhost-DEFAULT:\Databases\" & _db.Databases(0)).Split({vbCrLf}, StringSplitOptions.None))
        Finally
            restore()
        End Try
    End Sub

    ' Job: browse SQL servers. Expanding the connected server lists its folders; Databases lists
    ' the server's own databases, and a database's Tables its tables. Set Location in Console on a
    ' table moves the console there, and "cd .." from it lands in the Tables folder.
    <Fact>
    Public Sub ExpandingTheServerListsItsDatabasesAndTables()
        Dim restore = ShowPane()
        Try
            Dim n As Node = ConnectedMachineServer()
            If _app.Ui(Function() n.Nodes.Count) = 0 Then Assert.Equal({"Databases"}, Expand(n))
            Dim databases As Node = Child(n, "Databases")
            Dim names = If(_app.Ui(Function() databases.Nodes.Count) = 0, Expand(databases), Children(databases))
            Dim own = SqlServerData.Psql("postgres", "SELECT datname FROM pg_database WHERE NOT datistemplate AND datallowconn ORDER BY 1").Split({vbLf}, StringSplitOptions.RemoveEmptyEntries)
            Assert.Equal(own, names)
            Assert.Contains(_db.Databases(1), names)
            Dim a As Node = Child(databases, _db.Databases(0))
            Assert.Equal({"Tables"}, Expand(a))
            Assert.Equal({"public." & _db.Table}, Expand(Child(a, "Tables")))
            _app.TypeLine("Push-Location")
            ClickNode(Child(Child(a, "Tables"), "public." & _db.Table))
            ' The menu's line runs on its own: its prompt is awaited before the next line is typed.
            Dim prompts As Integer = _app.Prompts
            _app.Ui(Sub() Pane.SetPSPathToolStripMenuItem.PerformClick())
            Assert.True(AppFixture.Within(60, Function() _app.Prompts > prompts))
            Assert.Contains("localhost-DEFAULT:/Databases/" & _db.Databases(0) & "/Tables", _app.TypeLine("cd ..; $pwd.Path; Pop-Location").Split({vbCrLf}, StringSplitOptions.None))
        Finally
            restore()
        End Try
    End Sub

    ' Job: run SQL Explorer tasks. A task whose parameters are bound to a table's Name and
    ' RowCount runs, after the confirmation, on the checked table, and its output goes to the
    ' task's log, which the program opens.
    <Fact>
    Public Sub TaskRunsOnTheCheckedTable()
        Dim restore = ShowPane()
        Dim script As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".ps1")
        File.WriteAllText(script, "param([string]$Name, [long]$RowCount) ""TASK:$Name has $RowCount rows""")
        Dim taskName As String = "Rows" & Guid.NewGuid().ToString("N").Substring(0, 6)
        Try
            Dim table As Node = TableNode(_db.Databases(0))
            Dim docs = _app.Ui(Function() _app.App.BarMainApp.Items.OfType(Of DevComponents.DotNetBar.DockContainerItem).ToList())
            Dim seen = _app.Ui(Function()
                                   Pane.AddTaskFileAPI(taskName, CType(table.Tag, SQLServerNodeProperties).Key, script, "[Name],[RowCount]")
                                   table.Checked = True
                                   Pane.AdvTreeObject.SelectedNode = table
                                   Return OnTaskRow(taskName, Pane.ExecuteToolStripMenuItem, Sub(f) f.DialogResult = DialogResult.Yes)
                               End Function)
            Assert.Equal({"Confirm before execution"}, seen.ToArray)
            Dim logs As String = cGetFolder.GetAppFolder(PermissionCheck.PermissionChecker.FolderType.SystemExplorerLog)
            Dim log As String = File.ReadAllText(Directory.GetFiles(logs, taskName & "_*.log").Single())
            Assert.Contains("Task Name : " & taskName, log)
            Assert.Contains("TASK:" & _db.Table & " has 3 rows", log)
            _app.Ui(Sub()
                        table.Checked = False
                        ' The task's log opened in an editor; the console, running the task, is in front.
                        For Each d In _app.App.BarMainApp.Items.OfType(Of DevComponents.DotNetBar.DockContainerItem).Except(docs).ToList()
                            _app.App.BarMainApp.CloseDockTab(d)
                        Next
                    End Sub)
        Finally
            restore()
        End Try
    End Sub

    ' Job: run SQL Explorer tasks without confirmation. With "Confirm before executing" unticked
    ' in the task's Properties, the task runs, with no dialog, on each checked table, and its log
    ' holds the output of both runs.
    <Fact>
    Public Sub TaskWithoutConfirmationRunsOnEachCheckedTable()
        Dim restore = ShowPane()
        Dim script As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".ps1")
        File.WriteAllText(script, "param([string]$Name, [long]$RowCount) ""TASK:$Name has $RowCount rows""")
        Dim taskName As String = "NoAsk" & Guid.NewGuid().ToString("N").Substring(0, 6)
        Try
            Dim tables As Node() = _db.Databases.Select(AddressOf TableNode).ToArray()
            Dim docs = _app.Ui(Function() _app.App.BarMainApp.Items.OfType(Of DevComponents.DotNetBar.DockContainerItem).ToList())
            _app.Ui(Sub()
                        Pane.AddTaskFileAPI(taskName, CType(tables(0).Tag, SQLServerNodeProperties).Key, script, "[Name],[RowCount]")
                        For Each t In tables
                            t.Checked = True
                        Next
                        Pane.AdvTreeObject.SelectedNode = tables(0)
                    End Sub)
            _app.Ui(Function() OnTaskRow(taskName, Pane.PropertyToolStripMenuItem, Sub(f)
                                                                                  CType(f, FormNewSQLTask).CheckBoxConfirm.Checked = False
                                                                                  CType(f, FormNewSQLTask).ButtonOK.PerformClick()
                                                                              End Sub))
            Assert.Empty(_app.Ui(Function() OnTaskRow(taskName, Pane.ExecuteToolStripMenuItem, Sub(f) f.Close())))
            Dim logs As String = cGetFolder.GetAppFolder(PermissionCheck.PermissionChecker.FolderType.SystemExplorerLog)
            Dim log As String = File.ReadAllText(Directory.GetFiles(logs, taskName & "_*.log").Single())
            Assert.Contains("TASK:" & _db.Table & " has 3 rows", log)
            Assert.Contains("TASK:" & _db.Table & " has 2 rows", log)
            _app.Ui(Sub()
                        For Each t In tables
                            t.Checked = False
                        Next
                        For Each d In _app.App.BarMainApp.Items.OfType(Of DevComponents.DotNetBar.DockContainerItem).Except(docs).ToList()
                            _app.App.BarMainApp.CloseDockTab(d)
                        Next
                    End Sub)
        Finally
            restore()
        End Try
    End Sub

    ' Job: create and delete SQL Explorer tasks. A task made from the current editor (Add Current
    ' Script on the task list's menu) is listed for the selected server with the editor's script;
    ' a blank name is refused with a message and the dialog stays open with what was typed;
    ' Delete on the menu, answered Yes, removes it again.
    <Fact>
    Public Sub TaskFromTheEditorIsListedAndDeleted()
        Dim restore = ShowPane()
        Dim taskName As String = "Ed" & Guid.NewGuid().ToString("N").Substring(0, 6)
        Dim kept As String = ""
        Try
            Dim n As Node = MachineServer()
            ClickNode(n)
            Dim key As String = _app.Ui(Function() CType(n.Tag, SQLServerNodeProperties).Key)
            Dim seen = _app.Ui(Function()
                                   _app.App.CreateNewDocumentTab()
                                   _app.App._activeEdit.Document.Text = "param($Name) ""Hi $Name"""
                                   Dim asked = RemoteTests.Answer(Sub() Pane.AddCurrentScriptToolStripMenuItemToolStripMenuItem.PerformClick(),
                                                                  Sub(f)
                                                                      CType(f, FormNewSQLTask).Taskname = " "
                                                                      CType(f, FormNewSQLTask).Description = "Greets"
                                                                      CType(f, FormNewSQLTask).ButtonOK.PerformClick()
                                                                  End Sub,
                                                                  Sub(f) f.Close(),
                                                                  Sub(f)
                                                                      kept = CType(f, FormNewSQLTask).Description
                                                                      CType(f, FormNewSQLTask).Taskname = taskName
                                                                      CType(f, FormNewSQLTask).ButtonOK.PerformClick()
                                                                  End Sub)
                                   _app.App._activeEdit.Document.Modified = False
                                   _app.App.BarMainApp.CloseDockTab(_app.App.BarMainApp.SelectedDockContainerItem)
                                   Return asked
                               End Function)
            Assert.Equal({"SQL Server Folder Task", "Error", "SQL Server Folder Task"}, seen.ToArray)
            Assert.Equal("Greets", kept)
            Dim mine = Function() _app.Ui(Function() If(Pane.ListTask(key), {}).Where(Function(t) t.Display = taskName).ToArray)
            Assert.Equal({"param($Name) ""Hi $Name"""}, mine().Select(Function(t) t.Script).ToArray)
            seen = _app.Ui(Function()
                               Pane.DataGridViewXTask.ClearSelection()
                               Pane.DataGridViewXTask.Rows.Cast(Of DataGridViewRow).First(Function(r) CStr(r.Cells(1).Value) = taskName).Selected = True
                               Return RemoteTests.Answer(Sub() Pane.DeleteToolStripMenuItem.PerformClick(), Sub(f) f.DialogResult = DialogResult.Yes)
                           End Function)
            Assert.Equal({"Delete Task Configuration"}, seen.ToArray)
            Assert.Empty(mine())
        Finally
            restore()
        End Try
    End Sub

    ' Job: the SQL Explorer in the script object model: $psplus.SQLPlugin.ListTask("") lists the
    ' pane's tasks.
    <Fact>
    Public Sub ListTaskAnswersInTheConsole()
        ' The pane with its file (set up as the plug-in $psplus.SQLPlugin works on).
        MachineServer()
        Dim script As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".ps1")
        File.WriteAllText(script, "Get-Date")
        Dim taskName As String = "Listed" & Guid.NewGuid().ToString("N").Substring(0, 6)
        _app.Ui(Function() Pane.AddTaskFileAPI(taskName, "", script, ""))
        Assert.Contains(taskName, _app.TypeLine("$psplus.SQLPlugin.ListTask('') | % { $_.Display }"))
    End Sub

    ' $psplus.SQLPlugin.AddNode answers with the path of the node it added.
    <Fact>
    Public Sub AddNodeAnswersWithThePathOfTheAddedNode()
        MachineServer()
        Dim name As String = "Added" & Guid.NewGuid().ToString("N").Substring(0, 6)
        Try
            Assert.Contains(name, _app.TypeLine("$psplus.SQLPlugin.AddNode('folder', '" & name & "')"))
        Finally
            _app.Ui(Sub() AllNodes(Pane.AdvTreeObject.Nodes).Where(Function(n) n.Text = name).ToList().ForEach(Sub(n) n.Remove()))
        End Try
    End Sub

    ' A server name that does not exist: Connect shows the program's message for the server, with
    ' the provider's "could not connect", the server stays disconnected, and the tree and
    ' Configuration take input again.
    <Fact>
    Public Sub ConnectingAServerThatDoesNotExistReportsTheFailure()
        Dim restore = ShowPane()
        Try
            Dim instance As String = "nosuchhost\DEFAULT"
            If Node(instance) Is Nothing Then AddThroughConfiguration(instance)
            Dim n As Node = Node(instance)
            Dim texts As New List(Of String)
            Dim seen = Connect(n, texts)
            Assert.Equal({instance}, seen.ToArray)
            Assert.Contains("Could not connect to '" & instance & "'", texts.Single())
            Assert.False(Connected(n))
            Assert.True(_app.Ui(Function() Pane.AdvTreeObject.Enabled AndAlso Pane.ButtonItemConfiguration.Enabled))
        Finally
            restore()
        End Try
    End Sub
End Class

' SQL Explorer on a later start: the servers the welcome wizard added come back with
' the pane. Each start is a program of its own, with a home folder of its own.
Public Class SQLExplorerRestartTests

    <Fact>
    Public Sub ServerAddedInTheWizardIsInThePaneAfterARestart()
        Dim home As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(home)
        Try
            Assert.Equal("", PSEditorExitTests.RunScenario("AddsTheServerInTheWizardAndExits", home, "SQLExplorerTests"))
            Assert.Equal("", PSEditorExitTests.RunScenario("FindsTheServerAfterTheRestartAndConnects", home, "SQLExplorerTests"))
        Finally
            Directory.Delete(home, True)
        End Try
    End Sub
End Class
