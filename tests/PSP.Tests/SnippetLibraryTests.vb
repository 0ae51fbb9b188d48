Imports System.Reflection

' The snippet window of the main window (its Refresh button, its tree's context menu).
<Collection("App")>
Public Class SnippetLibraryTests
    Implements IDisposable

    Private ReadOnly fx As AppFixture
    Private ReadOnly window As PSP.UserControlSnippets
    Private ReadOnly root As String = PSP.FolderFactory.GetFolder(PSP.FolderFactory.FolderType.SnippetUser)
    Private ReadOnly flow As String = Path.Combine(root, "EditorSnippets", "Tests")
    Private ReadOnly made As String() = {flow, Path.Combine(root, "EditorSnippets", "Taken"), Path.Combine(root, "EditorSnippets", "New Folder"), Path.Combine(root, "EditorSnippets", "Loops")}

    ' The user's snippet folder holds EditorSnippets\Tests\loop.snippet (title "For each") when the
    ' snippet window is refreshed.
    Public Sub New(ByVal fixture As AppFixture)
        fx = fixture
        window = fx.App.UserControlSnippets
        RemoveMade()
        Directory.CreateDirectory(flow)
        File.WriteAllText(Path.Combine(flow, "loop.snippet"), "<?xml version=""1.0"" encoding=""utf-8""?><CodeSnippets xmlns=""http://schemas.microsoft.com/VisualStudio/2005/CodeSnippet""><CodeSnippet Format=""1.0.0""><Header><Title>For each</Title><Shortcut>fe</Shortcut><Description>A loop.</Description><Author>me</Author></Header><Snippet><Code Language=""PowerShell""><![CDATA[foreach ($item in $items) { }]]></Code></Snippet></CodeSnippet></CodeSnippets>")
        fx.Click(window.ToolStripButtonRefresh)
    End Sub

    ' The window shows the user's snippets as they were before.
    Public Sub Dispose() Implements IDisposable.Dispose
        RemoveMade()
        fx.Click(window.ToolStripButtonRefresh)
    End Sub

    Private Sub RemoveMade()
        For Each d In made
            If Directory.Exists(d) Then Directory.Delete(d, True)
        Next
    End Sub

    Private Function Node(ByVal fullPath As String) As TreeNode
        Return fx.Ui(Function()
                         Dim found As TreeNode = Nothing
                         Dim walk As Action(Of TreeNodeCollection) = Sub(nodes)
                                                                         For Each n As TreeNode In nodes
                                                                             If n.FullPath = fullPath Then found = n
                                                                             walk(n.Nodes)
                                                                         Next
                                                                     End Sub
                         walk(window.FolderView1.TreeView1.Nodes)
                         Return found
                     End Function)
    End Function

    ''' <summary>Right-clicks the node, as the user does before choosing from its context menu.</summary>
    Private Sub RightClick(ByVal n As TreeNode)
        fx.Ui(Sub()
                  Raise(window.FolderView1.TreeView1, "OnNodeMouseClick", New TreeNodeMouseClickEventArgs(n, MouseButtons.Right, 1, 0, 0))
                  window.FolderView1.ContextMenuFolder.Close()
              End Sub)
    End Sub

    ''' <summary>Ends the label edit of the node with the text typed, as the tree does.</summary>
    Private Function EditLabel(ByVal n As TreeNode, ByVal text As String) As NodeLabelEditEventArgs
        Dim e As New NodeLabelEditEventArgs(n, text)
        fx.Ui(Sub() Raise(window.FolderView1.TreeView1, "OnAfterLabelEdit", e))
        Return e
    End Function

    Private Shared Sub Raise(ByVal tree As TreeView, ByVal onEvent As String, ByVal e As EventArgs)
        GetType(TreeView).GetMethod(onEvent, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(tree, {e})
    End Sub

    ''' <summary>Chooses the menu item, answering the windows it opens in order.</summary>
    Private Function Choose(ByVal item As ToolStripMenuItem, ByVal ParamArray answers() As DialogResult) As List(Of String)
        Return fx.Ui(Function() RemoteTests.Answer(Sub() item.PerformClick(), answers.Select(Function(r) New Action(Of Form)(Sub(f) f.DialogResult = r)).ToArray()))
    End Function

    ' Job: browse the snippet library: folders by name, snippets by their title, each node
    ' knowing its file.
    <Fact>
    Public Sub UserSnippetsAreShownByFolderAndTitle()
        Dim snippet = Node("Snippets\EditorSnippets\Tests\For each")
        Assert.NotNull(snippet)
        Assert.Equal(Path.Combine(flow, "loop.snippet"), CType(snippet.Tag, PSP.TreeEntry).Origin)
        Assert.Equal("foreach ($item in $items) { }", CType(snippet.Tag, PSP.TreeEntry).Content)
    End Sub

    ' Insert on a snippet puts its code at the caret of the editor in front.
    <Fact>
    Public Sub InsertPutsTheSnippetAtTheEditorsCaret()
        Dim file As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".ps1")
        IO.File.WriteAllText(file, "$d = " & vbLf)
        Dim ed = fx.OpenEditor(Of PSEditorControl)(file)
        Try
            fx.Ui(Sub() ed.SyntaxEditorMain.Caret.Offset = 5)
            RightClick(Node("Snippets\EditorSnippets\Tests\For each"))
            Choose(window.FolderView1.InsertSnippetToolStripMenuItem)
            Assert.Equal("$d = foreach ($item in $items) { }" & vbLf, fx.Ui(Function() ed.SyntaxEditorMain.Document.Text))
        Finally
            fx.CloseEditor(ed)
            IO.File.Delete(file)
        End Try
    End Sub

    ' Job: manage snippet folders: a new folder is made on disk, named by editing its label, and
    ' deleted with its files after the user confirms.
    <Fact>
    Public Sub NewFolderIsCreatedRenamedAndDeletedOnDisk()
        Dim fv = window.FolderView1
        RightClick(Node("Snippets\EditorSnippets"))
        Choose(fv.NewFolderToolStripMenuItem)
        Dim created As TreeNode = fx.Ui(Function() fv.TreeView1.SelectedNode)
        Assert.Equal("New Folder", created.Text)
        Assert.True(Directory.Exists(CType(created.Tag, PSP.TreeEntry).Origin))
        EditLabel(created, "Loops")
        Dim loops As String = Path.Combine(root, "EditorSnippets", "Loops")
        Assert.True(Directory.Exists(loops))

        File.WriteAllText(Path.Combine(loops, "x.snippet"), "")
        RightClick(created)
        Assert.Equal(New String() {"Delete?"}, Choose(fv.DeleteFolderToolStripMenuItem, DialogResult.Yes).ToArray())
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
                          Return fx.Ui(Function() String.Join(",", {fv.NewFolderToolStripMenuItem, fv.NewSnippetsToolStripMenuItem, fv.menuRename, fv.DeleteFolderToolStripMenuItem, fv.InsertSnippetToolStripMenuItem, fv.EditSnippetsToolStripMenuItem, fv.DeleteSnippetsToolStripMenuItem}.Where(Function(m) m.Available).Select(Function(m) m.Name)))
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
        Choose(fv.menuRename)
        Dim refused As NodeLabelEditEventArgs = Nothing
        Dim asked = fx.Ui(Function() RemoteTests.Answer(Sub() refused = EditLabel(Node("Snippets\EditorSnippets\Tests"), "Taken"), Sub(f) f.DialogResult = DialogResult.OK))
        Assert.True(refused.CancelEdit)
        Assert.Equal(1, asked.Count)
        Assert.True(Directory.Exists(flow))

        Dim snippet = Node("Snippets\EditorSnippets\Tests\For each")
        EditLabel(snippet, "Each")
        Dim renamed As String = Path.Combine(flow, "Each.snippet")
        Assert.True(File.Exists(renamed))
        Assert.Equal(renamed, CType(snippet.Tag, PSP.TreeEntry).Origin)

        RightClick(snippet)
        Choose(fv.DeleteSnippetsToolStripMenuItem, DialogResult.Yes)
        Assert.False(File.Exists(renamed))
        Assert.Null(snippet.TreeView)
    End Sub

    ' The Delete key leaves a built-in folder on disk, as its context menu does.
    <Fact>
    Public Sub DeleteKeyKeepsTheBuiltInFolders()
        Dim fv = window.FolderView1
        Dim builtIn = Node("Snippets\EditorSnippets")
        Dim asked = fx.Ui(Function() RemoteTests.Answer(Sub()
                                                             fv.TreeView1.SelectedNode = builtIn
                                                             GetType(PSP.FolderView).GetMethod("ProcessCmdKey", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(fv, {New Message(), Keys.Delete})
                                                         End Sub, Sub(f) f.DialogResult = DialogResult.Yes))
        Assert.Empty(asked)
        Assert.True(File.Exists(Path.Combine(flow, "loop.snippet")))
    End Sub
End Class
