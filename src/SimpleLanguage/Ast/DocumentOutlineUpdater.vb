Imports ActiproSoftware.SyntaxEditor

Namespace SimpleLanguage.Ast
''' <summary>
''' Fills a document outline TreeView from a parsed document: one tree node per AST node, with the
''' node's DisplayText and ImageIndex and the AST node in the Tag. The outline is rebuilt on each
''' Process call; when the tree already shows the same document (its Tag holds the document Guid),
''' the nodes that were expanded are expanded again.
''' </summary>
Public Class DocumentOutlineUpdater
    Private _documentGuid As Guid
    Private _treeView As TreeView

    Public Sub New(ByVal documentGuid As Guid, ByVal treeView As TreeView)
        _documentGuid = documentGuid
        _treeView = treeView
    End Sub

    Public Sub Process(ByVal compilationUnit As ICompilationUnit)
        Dim root As IAstNode = TryCast(compilationUnit, IAstNode)
        Dim expanded As New Dictionary(Of String, Boolean)
        If TypeOf _treeView.Tag Is Guid AndAlso CType(_treeView.Tag, Guid) = _documentGuid Then
            CollectExpanded(_treeView.Nodes, expanded)
        End If
        _treeView.BeginUpdate()
        Try
            _treeView.Nodes.Clear()
            _treeView.Tag = _documentGuid
            If root IsNot Nothing Then AddChildren(root, _treeView.Nodes, expanded)
        Finally
            _treeView.EndUpdate()
        End Try
    End Sub

    Private Sub AddChildren(ByVal node As IAstNode, ByVal nodes As TreeNodeCollection, ByVal expanded As Dictionary(Of String, Boolean))
        If node.ChildNodes Is Nothing Then Return
        For i As Integer = 0 To node.ChildNodes.Count - 1
            Dim child As IAstNode = node.ChildNodes(i)
            If child Is Nothing Then Continue For
            Dim treeNode As New TreeNode(child.DisplayText)
            treeNode.ImageIndex = child.ImageIndex
            treeNode.SelectedImageIndex = child.ImageIndex
            treeNode.Tag = child
            nodes.Add(treeNode)
            AddChildren(child, treeNode.Nodes, expanded)
            If expanded.ContainsKey(treeNode.FullPath) Then treeNode.Expand()
        Next
    End Sub

    Private Sub CollectExpanded(ByVal nodes As TreeNodeCollection, ByVal expanded As Dictionary(Of String, Boolean))
        For Each treeNode As TreeNode In nodes
            If treeNode.IsExpanded Then
                expanded(treeNode.FullPath) = True
                CollectExpanded(treeNode.Nodes, expanded)
            End If
        Next
    End Sub
End Class
End Namespace
