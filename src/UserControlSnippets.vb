''' <summary>
''' Hosts a folder view of the user snippet folder. The view loads on refresh or through
''' LoadSnippet, and insert enabling and snippet-node updates are passed straight to it.
''' </summary>
Public Class UserControlSnippets
    Private Sub ToolStripButtonRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonRefresh.Click
        Me.FolderView1.Init(FolderFactory.GetFolder(FolderFactory.FolderType.SnippetUser), True)
    End Sub

    Public Sub LoadSnippet()
        ' Makes the same call as the refresh button, so both reload the view in the same way.
        Me.FolderView1.Init(FolderFactory.GetFolder(FolderFactory.FolderType.SnippetUser), True)
    End Sub

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()


    End Sub

    Public Sub EnableInsert(ByVal bool As Boolean)
        Me.FolderView1.EnableInsert(bool)
    End Sub

    Public Sub updateSnippetNode(ByVal file As String)
        Me.FolderView1.updateSnippetNode(file)
    End Sub
End Class
