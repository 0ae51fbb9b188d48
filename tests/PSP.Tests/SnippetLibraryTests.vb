Public Class SnippetLibraryTests
    Implements IDisposable

    Private ReadOnly host As New Form With {.Width = 300, .Height = 500}
    Private ReadOnly window As New PSP.UserControlSnippets With {.Dock = DockStyle.Fill}
    Private ReadOnly root As String = PSP.FolderFactory.GetFolder(PSP.FolderFactory.FolderType.SnippetUser)
    Private ReadOnly flow As String = Path.Combine(root, "EditorSnippets", "Tests")
    Private ReadOnly made As String() = {flow, Path.Combine(root, "EditorSnippets", "Taken"), Path.Combine(root, "EditorSnippets", "New Folder")}

    ' The user's snippet folder holds EditorSnippets\Tests\loop.snippet (title "For each") when the
    ' snippet window opens.
    Public Sub New()
        RemoveMade()
        Directory.CreateDirectory(flow)
        File.WriteAllText(Path.Combine(flow, "loop.snippet"), "<?xml version=""1.0"" encoding=""utf-8""?><CodeSnippets xmlns=""http://schemas.microsoft.com/VisualStudio/2005/CodeSnippet""><CodeSnippet Format=""1.0.0""><Header><Title>For each</Title><Shortcut>fe</Shortcut><Description>A loop.</Description><Author>me</Author></Header><Snippet><Code Language=""PowerShell""><![CDATA[foreach ($item in $items) { }]]></Code></Snippet></CodeSnippet></CodeSnippets>")
        host.Controls.Add(window)
        host.Show()
        window.LoadSnippet()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        SharingTests.StopAnswering()
        host.Dispose()
        RemoveMade()
    End Sub

    Private Sub RemoveMade()
        For Each d In made
            If Directory.Exists(d) Then Directory.Delete(d, True)
        Next
    End Sub

    Private Function Node(ByVal fullPath As String) As TreeNode
        Dim found As TreeNode = Nothing
        Dim walk As Action(Of TreeNodeCollection) = Sub(nodes)
                                                        For Each n As TreeNode In nodes
                                                            If n.FullPath = fullPath Then found = n
                                                            walk(n.Nodes)
                                                        Next
                                                    End Sub
        walk(window.FolderView1.TreeView1.Nodes)
        Return found
    End Function

    ''' <summary>Right-clicks the node, as the user does before choosing from the context menu.</summary>
    Private Sub RightClick(ByVal n As TreeNode)
        ScriptLibraryTests.CallPrivate(window.FolderView1, "TreeView1_NodeMouseClick", Nothing, New TreeNodeMouseClickEventArgs(n, MouseButtons.Right, 1, 0, 0))
        window.FolderView1.ContextMenuFolder.Close()
    End Sub

    ' Job: browse the snippet library: folders by name, snippets by their title, each node
    ' knowing its file.
    <Fact>
    Public Sub UserSnippetsAreShownByFolderAndTitle()
        Dim snippet = Node("Snippets\EditorSnippets\Tests\For each")
        Assert.NotNull(snippet)
        Assert.Equal(Path.Combine(flow, "loop.snippet"), CType(snippet.Tag, PSP.TreeEntry).Origin)
        Assert.Equal("foreach ($item in $items) { }", CType(snippet.Tag, PSP.TreeEntry).Content)
    End Sub

    ' Job: manage snippet folders: a new folder is made on disk, named by editing its label, and
    ' deleted with its files after the user confirms.
    <Fact>
    Public Sub NewFolderIsCreatedRenamedAndDeletedOnDisk()
        Dim fv = window.FolderView1
        RightClick(Node("Snippets\EditorSnippets"))
        ScriptLibraryTests.CallPrivate(fv, "NewFolderToolStripMenuItem_Click", Nothing, EventArgs.Empty)
        Dim created As TreeNode = fv.TreeView1.SelectedNode
        Assert.Equal("New Folder", created.Text)
        Assert.True(Directory.Exists(CType(created.Tag, PSP.TreeEntry).Origin))
        ScriptLibraryTests.CallPrivate(fv, "TreeView1_AfterLabelEdit", Nothing, New NodeLabelEditEventArgs(created, "Loops"))
        Dim loops As String = Path.Combine(root, "EditorSnippets", "Loops")
        Assert.True(Directory.Exists(loops))

        File.WriteAllText(Path.Combine(loops, "x.snippet"), "")
        RightClick(created)
        Dim asked = SharingTests.Answer(Nothing, DialogResult.Yes)
        ScriptLibraryTests.CallPrivate(fv, "DeleteFolderToolStripMenuItem_Click", Nothing, EventArgs.Empty)
        Assert.Equal(New String() {"Delete?"}, asked.ToArray())
        Assert.False(Directory.Exists(loops))
        Assert.Null(created.TreeView)
    End Sub

    ' Root: only new folder/snippet; the three built-in folders can't be renamed or deleted, other
    ' folders can; a snippet can be inserted, edited and deleted.
    <Fact>
    Public Sub ContextMenuOffersOnlyWhatTheNodeAllows()
        Dim fv = window.FolderView1
        Dim offered = Function(fullPath As String)
                          RightClick(Node(fullPath))
                          Return String.Join(",", {fv.NewFolderToolStripMenuItem, fv.NewSnippetsToolStripMenuItem, fv.menuRename, fv.DeleteFolderToolStripMenuItem, fv.InsertSnippetToolStripMenuItem, fv.EditSnippetsToolStripMenuItem, fv.DeleteSnippetsToolStripMenuItem}.Where(Function(m) m.Available).Select(Function(m) m.Name))
                      End Function
        Assert.Equal("NewFolderToolStripMenuItem,NewSnippetsToolStripMenuItem", offered("Snippets"))
        Assert.Equal("NewFolderToolStripMenuItem,NewSnippetsToolStripMenuItem", offered("Snippets\EditorSnippets"))
        Assert.Equal("NewFolderToolStripMenuItem,NewSnippetsToolStripMenuItem,menuRename,DeleteFolderToolStripMenuItem", offered("Snippets\EditorSnippets\Tests"))
        Assert.Equal("InsertSnippetToolStripMenuItem,EditSnippetsToolStripMenuItem,DeleteSnippetsToolStripMenuItem", offered("Snippets\EditorSnippets\Tests\For each"))
    End Sub

    ' A rename onto an existing name is refused; a snippet renamed keeps its .snippet file, and a
    ' deleted snippet's file is gone.
    <Fact>
    Public Sub RenameRefusesTakenNamesAndSnippetsStaySnippetFiles()
        Dim fv = window.FolderView1
        Directory.CreateDirectory(Path.Combine(root, "EditorSnippets", "Taken"))
        RightClick(Node("Snippets\EditorSnippets\Tests"))
        ScriptLibraryTests.CallPrivate(fv, "menuRename_Click", Nothing, EventArgs.Empty)
        Dim asked = SharingTests.Answer(Nothing, DialogResult.OK)
        Dim refused As New NodeLabelEditEventArgs(Node("Snippets\EditorSnippets\Tests"), "Taken")
        ScriptLibraryTests.CallPrivate(fv, "TreeView1_AfterLabelEdit", Nothing, refused)
        Assert.True(refused.CancelEdit)
        Assert.Equal(1, asked.Count)
        Assert.True(Directory.Exists(flow))

        Dim snippet = Node("Snippets\EditorSnippets\Tests\For each")
        ScriptLibraryTests.CallPrivate(fv, "TreeView1_AfterLabelEdit", Nothing, New NodeLabelEditEventArgs(snippet, "Each"))
        Dim renamed As String = Path.Combine(flow, "Each.snippet")
        Assert.True(File.Exists(renamed))
        Assert.Equal(renamed, CType(snippet.Tag, PSP.TreeEntry).Origin)

        RightClick(snippet)
        SharingTests.Answer(Nothing, DialogResult.Yes)
        ScriptLibraryTests.CallPrivate(fv, "DeleteSnippetsToolStripMenuItem_Click", Nothing, EventArgs.Empty)
        Assert.False(File.Exists(renamed))
        Assert.Null(snippet.TreeView)
    End Sub
End Class
