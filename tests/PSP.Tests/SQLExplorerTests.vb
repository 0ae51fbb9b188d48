Imports DevComponents.AdvTree

Public Class SQLExplorerTests
    Private Shared ReadOnly CloseIt As Action(Of Form) = Sub(f) f.Close()

    ''' <summary>A copy of the shipped SQL Explorer file (one "SQL Servers" folder) in a new temp folder.</summary>
    Private Shared Function ExplorerCopy() As String
        Dim dir As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        Dim target As String = Path.Combine(dir, "SQLExplorer.XML")
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Internal", "SystemExplorer", "Internal", "SQLExplorer.xml"), target)
        Return target
    End Function

    Private Shared Function Setup(file As String) As UserControlSQLExplorerSetup
        Dim s = SystemExplorerTests.Shown(New UserControlSQLExplorerSetup)
        s.xmlfilename = file
        s.loadXML()
        Return s
    End Function

    Private Shared Function Server(instance As String, Optional user As String = "", Optional password As String = "") As Action(Of Form)
        Return Sub(f)
                   Dim w = CType(f, FormSQLServerWizard)
                   w.Authentication = If(user = "", "Window Authentication", "SQL  Authentication")
                   w.Username = user
                   w.Password = password
                   w.ServerInstance = instance
                   w.ButtonOK.PerformClick()
               End Sub
    End Function

    Private Shared Function Captions(nodes As NodeCollection) As String()
        Return nodes.Cast(Of Node).Select(Function(n) n.Text).ToArray
    End Function

    ' Job: set up SQL servers and groups. A server added to a folder with SQL authentication and a
    ' group added at the top are saved to the explorer file (the password only encrypted) and
    ' come back with the server's drive name, path, user and password.
    <Fact>
    Public Sub ServersAndGroupsAreSavedToTheExplorerFile()
        Dim file As String = ExplorerCopy()
        Dim s = Setup(file)
        s.AdvTreeSetting.SelectedNode = s.AdvTreeSetting.Nodes(0)
        RemoteTests.Answer(Sub() s.AddServer(), Server("HOST\SQLEXPRESS", "sa", "s3cret"))
        s.AdvTreeSetting.SelectedNode = Nothing
        RemoteTests.Answer(Sub() s.AddGroup(), Sub(f)
                                                   CType(f, FormFolderWizard).FolderName = "Test"
                                                   CType(f, FormFolderWizard).ButtonOK.PerformClick()
                                               End Sub)
        s.SaveXML()
        Assert.DoesNotContain("s3cret", IO.File.ReadAllText(file))

        Dim again = Setup(file)
        Assert.Equal({"SQL Servers", "Test"}, Captions(again.AdvTreeSetting.Nodes))
        Dim n As Node = again.AdvTreeSetting.Nodes(0).Nodes.Cast(Of Node).Single()
        Assert.Equal("HOST\SQLEXPRESS(sa)", n.Text)
        Dim p = CType(n.Tag, SQLServerNodeProperties)
        Assert.Equal({"HOST\SQLEXPRESS", "HOST-SQLEXPRESS-sa", "HOST-SQLEXPRESS-sa:\", "sa", "s3cret"}, {p.ServerInstance, p.Name, p.PSPath, p.Username, p._password})
        Assert.Equal("Server : HOST-SQLEXPRESS-sa" & vbCrLf & "ServerInstance : HOST\SQLEXPRESS" & vbCrLf & "Authentication : SQL  Authentication" & vbCrLf & vbCrLf, again.ServerSummary)
    End Sub

    ' Each server gets its own PSDrive: a server whose drive name is already taken is refused
    ' with a message, while editing a server may keep its own name.
    <Fact>
    Public Sub AServerDriveNameIsUsedOnlyOnce()
        Dim file As String = ExplorerCopy()
        Dim s = Setup(file)
        RemoteTests.Answer(Sub() s.AddServer(), Server("HOST\SQLEXPRESS"))
        Dim seen = RemoteTests.Answer(Sub() s.AddServer(), Server("HOST\SQLEXPRESS"), CloseIt)
        Assert.Contains("Error", seen)
        Assert.Equal({"SQL Servers", "HOST\SQLEXPRESS"}, Captions(s.AdvTreeSetting.Nodes))

        s.AdvTreeSetting.SelectedNode = s.AdvTreeSetting.Nodes(1)
        seen = RemoteTests.Answer(Sub() RemoteTests.Click(s, "ButtonConfigurationWizard_Click"),
                                  Sub(f)
                                      CType(f, FormSQLServerWizard).Description = "edited"
                                      CType(f, FormSQLServerWizard).ButtonOK.PerformClick()
                                  End Sub)
        Assert.Equal({"SQL Server Configuration"}, seen.ToArray)
        Assert.Equal("edited", CType(s.AdvTreeSetting.Nodes(1).Tag, SQLServerNodeProperties).Description)
    End Sub

    ' Servers and groups keep the order they are moved to, and a confirmed delete removes the
    ' entry with what it holds.
    <Fact>
    Public Sub EntriesAreReorderedAndDeleted()
        Dim s = Setup(ExplorerCopy())
        For Each i In {"A", "B"}
            RemoteTests.Answer(Sub() s.AddServer(), Server(i))
        Next
        s.AdvTreeSetting.SelectedNode = s.AdvTreeSetting.Nodes(2)
        RemoteTests.Click(s, "ButtonNodeMoveUp_Click")
        Assert.Equal({"SQL Servers", "B", "A"}, Captions(s.AdvTreeSetting.Nodes))
        s.AdvTreeSetting.SelectedNode = s.AdvTreeSetting.Nodes(0)
        RemoteTests.Click(s, "ButtonNodeMoveDown_Click")
        Assert.Equal({"B", "SQL Servers", "A"}, Captions(s.AdvTreeSetting.Nodes))
        RemoteTests.Answer(Sub() RemoteTests.Click(s, "ButtonNodeDelete_Click"), Sub(f) f.DialogResult = DialogResult.No)
        Assert.Equal(3, s.AdvTreeSetting.Nodes.Count)
        RemoteTests.Answer(Sub() RemoteTests.Click(s, "ButtonNodeDelete_Click"), Sub(f) f.DialogResult = DialogResult.Yes)
        Assert.Equal({"B", "A"}, Captions(s.AdvTreeSetting.Nodes))
    End Sub

    ' Job: SQL Explorer tasks. A task stored for the explorer is exported with the task list as
    ' XML and imported into another explorer, replacing its list and saved to its task file.
    <Fact>
    Public Sub TaskListIsExportedAndImportedAsXml()
        Dim file As String = ExplorerCopy()
        Dim script As String = Path.Combine(Path.GetDirectoryName(file), "q.ps1")
        IO.File.WriteAllText(script, "param([string]$Database) Invoke-Sqlcmd -Query 'select 1' -Database $Database")
        Dim sqlx = SystemExplorerTests.Shown(New UserControlSQLExplorer)
        sqlx.Open(file)
        sqlx.AddTaskFileAPI("Select one", "", script, "")
        Dim export As String = Path.Combine(Path.GetDirectoryName(file), "tasks.xml")
        RemoteTests.Answer(Sub() RemoteTests.Click(sqlx, "WriteToXMLToolStripMenuItem_Click"), SystemExplorerTests.ChooseFile(export))

        Dim other As String = ExplorerCopy()
        Dim target = SystemExplorerTests.Shown(New UserControlSQLExplorer)
        target.Open(other)
        target.AddTaskFileAPI("Old", "", script, "")
        RemoteTests.Answer(Sub() RemoteTests.Click(target, "ReadFromXMLToolStripMenuItem_Click"), SystemExplorerTests.ChooseFile(export))
        Dim reopened As New UserControlSQLExplorer
        reopened.Open(other)
        Dim task = reopened.ListTask("").Single()
        Assert.Equal({"Select one", "Database|X|string|X||X||Z|"}, {task.Display, task.Parameter})
    End Sub
End Class
