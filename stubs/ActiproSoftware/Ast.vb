' Stand-in for the ActiproSoftware editor library: abstract syntax tree nodes and parse data contracts.

Namespace ActiproSoftware.SyntaxEditor

    Public Interface IAstNode
        ReadOnly Property ChildNodes() As IAstNodeList
        ReadOnly Property ChildNodeCount() As Integer
        Property ContextID() As Integer
        ReadOnly Property DisplayText() As String
        ReadOnly Property ImageIndex() As Integer
        ReadOnly Property Key() As String
        ReadOnly Property NavigationOffset() As Integer
        ReadOnly Property ParentNode() As IAstNode
        ReadOnly Property StartOffset() As Integer
        ReadOnly Property EndOffset() As Integer
        ReadOnly Property TextRange() As TextRange
    End Interface

    Public Interface IAstNodeList
        Inherits IEnumerable
        ReadOnly Property Count() As Integer
        Default ReadOnly Property Item(ByVal index As Integer) As IAstNode
        Sub Add(ByVal node As IAstNode)
        Sub Replace(ByVal node As IAstNode, ByVal contextID As Integer)
    End Interface

    ''' <summary>The child nodes of a node, each tagged with a context ID.</summary>
    Public Class AstNodeList
        Implements IAstNodeList

        Private _owner As AstNodeBase
        Private _list As New List(Of IAstNode)

        Friend Sub New(ByVal owner As AstNodeBase)
            _owner = owner
        End Sub

        Public ReadOnly Property Count() As Integer Implements IAstNodeList.Count
            Get
                Return _list.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As IAstNode Implements IAstNodeList.Item
            Get
                Return _list(index)
            End Get
        End Property

        Public Sub Add(ByVal node As IAstNode) Implements IAstNodeList.Add
            If node Is Nothing Then Return
            Dim b As AstNodeBase = TryCast(node, AstNodeBase)
            If b IsNot Nothing Then b._parent = _owner
            _list.Add(node)
        End Sub

        ''' <summary>Puts the node in the place of the child with the context ID (or adds it).</summary>
        Public Sub Replace(ByVal node As IAstNode, ByVal contextID As Integer) Implements IAstNodeList.Replace
            Dim i As Integer = _list.FindIndex(Function(n) n.ContextID = contextID)
            If node Is Nothing Then
                If i >= 0 Then _list.RemoveAt(i)
                Return
            End If
            node.ContextID = contextID
            Dim b As AstNodeBase = TryCast(node, AstNodeBase)
            If b IsNot Nothing Then b._parent = _owner
            If i >= 0 Then
                _list(i) = node
            Else
                _list.Add(node)
            End If
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _list.GetEnumerator()
        End Function
    End Class

    ''' <summary>A view of the child nodes of a node that have one context ID.</summary>
    Public Class AstNodeListWrapper
        Implements IAstNodeList

        Private _node As IAstNode
        Private _contextID As Integer

        Public Sub New(ByVal node As IAstNode, ByVal contextID As Integer)
            _node = node
            _contextID = contextID
        End Sub

        Private Function Items() As List(Of IAstNode)
            Return _node.ChildNodes.Cast(Of IAstNode)().Where(Function(n) n.ContextID = _contextID).ToList()
        End Function

        Public ReadOnly Property Count() As Integer Implements IAstNodeList.Count
            Get
                Return Items().Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As IAstNode Implements IAstNodeList.Item
            Get
                Return Items()(index)
            End Get
        End Property

        Public Sub Add(ByVal node As IAstNode) Implements IAstNodeList.Add
            If node Is Nothing Then Return
            node.ContextID = _contextID
            _node.ChildNodes.Add(node)
        End Sub

        Public Sub Replace(ByVal node As IAstNode, ByVal contextID As Integer) Implements IAstNodeList.Replace
            _node.ChildNodes.Replace(node, contextID)
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Items().GetEnumerator()
        End Function
    End Class

    ''' <summary>The base of the program's syntax tree nodes.</summary>
    Public MustInherit Class AstNodeBase
        Implements IAstNode

        Private _children As AstNodeList
        Private _start As Integer = -1
        Private _end As Integer = -1
        Friend _parent As IAstNode

        Protected Sub New()
            _children = New AstNodeList(Me)
        End Sub

        Protected Sub New(ByVal textRange As TextRange)
            Me.New()
            _start = textRange.StartOffset
            _end = textRange.EndOffset
        End Sub

        Public ReadOnly Property ChildNodes() As IAstNodeList Implements IAstNode.ChildNodes
            Get
                Return _children
            End Get
        End Property

        Public ReadOnly Property ChildNodeCount() As Integer Implements IAstNode.ChildNodeCount
            Get
                Return _children.Count
            End Get
        End Property

        Public MustOverride Property ContextID() As Integer Implements IAstNode.ContextID

        Public Overridable ReadOnly Property DisplayText() As String Implements IAstNode.DisplayText
            Get
                Return Me.GetType().Name
            End Get
        End Property

        Public Overridable ReadOnly Property ImageIndex() As Integer Implements IAstNode.ImageIndex
            Get
                Return -1
            End Get
        End Property

        Public Overridable ReadOnly Property Key() As String Implements IAstNode.Key
            Get
                Return Me.GetType().Name & "_" & _start
            End Get
        End Property

        Public Overridable ReadOnly Property IsLanguageRoot() As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overridable ReadOnly Property NavigationOffset() As Integer Implements IAstNode.NavigationOffset
            Get
                Return _start
            End Get
        End Property

        Public ReadOnly Property ParentNode() As IAstNode Implements IAstNode.ParentNode
            Get
                Return _parent
            End Get
        End Property

        Public Property StartOffset() As Integer Implements IAstNode.StartOffset
            Get
                Return _start
            End Get
            Set(ByVal value As Integer)
                _start = value
            End Set
        End Property

        Public Property EndOffset() As Integer Implements IAstNode.EndOffset
            Get
                Return _end
            End Get
            Set(ByVal value As Integer)
                _end = value
            End Set
        End Property

        Public ReadOnly Property HasStartOffset() As Boolean
            Get
                Return _start >= 0
            End Get
        End Property

        Public ReadOnly Property HasEndOffset() As Boolean
            Get
                Return _end >= 0
            End Get
        End Property

        Public Property TextRange() As TextRange Implements IAstNode.TextRange
            Get
                Return New TextRange(_start, _end)
            End Get
            Set(ByVal value As TextRange)
                _start = value.StartOffset
                _end = value.EndOffset
            End Set
        End Property

        ''' <summary>The first child with the context ID, or Nothing.</summary>
        Public Function GetChildNode(ByVal contextID As Integer) As IAstNode
            For i As Integer = 0 To _children.Count - 1
                If _children(i).ContextID = contextID Then Return _children(i)
            Next
            Return Nothing
        End Function

        Public Overrides Function ToString() As String
            Return DisplayText
        End Function
    End Class

    Public Interface ISemanticParseData
        Property SourceKey() As String
        ReadOnly Property HasErrors() As Boolean
        ReadOnly Property SyntaxErrors() As IList
    End Interface

    Public Interface ICompilationUnit
        Inherits IAstNode
        Property SourceKey() As String
        ReadOnly Property HasErrors() As Boolean
        ReadOnly Property SyntaxErrors() As IList
        Property HasLanguageTransitions() As Boolean
        Function ShouldVisitChildNodesForOutlining(ByVal node As IAstNode) As Boolean
        Sub UpdateOutliningParser(ByVal outliningParser As CollapsibleNodeOutliningParser)
    End Interface

    Public Interface IOutliningNodeParseData
        ReadOnly Property IndicatorVisible() As Boolean
        ReadOnly Property IsLanguageTransition() As Boolean
    End Interface

    Public Interface ICollapsibleNode
        Inherits IOutliningNodeParseData
        ReadOnly Property StartOffset() As Integer
        ReadOnly Property EndOffset() As Integer
        ReadOnly Property IsCollapsible() As Boolean
    End Interface

    ''' <summary>Builds outlining nodes from the collapsible nodes of a syntax tree.</summary>
    Public Class CollapsibleNodeOutliningParser
        Private _nodes As New List(Of ICollapsibleNode)

        Public ReadOnly Property Nodes() As List(Of ICollapsibleNode)
            Get
                Return _nodes
            End Get
        End Property

        Public Sub Add(ByVal node As ICollapsibleNode)
            _nodes.Add(node)
        End Sub

        ''' <summary>Walks the tree of the compilation unit and collects the collapsible nodes.</summary>
        Public Sub Parse(ByVal compilationUnit As ICompilationUnit)
            _nodes.Clear()
            Dim root As IAstNode = TryCast(compilationUnit, IAstNode)
            If root IsNot Nothing Then Visit(root, compilationUnit)
            compilationUnit.UpdateOutliningParser(Me)
        End Sub

        Private Sub Visit(ByVal node As IAstNode, ByVal unit As ICompilationUnit)
            Dim c As ICollapsibleNode = TryCast(node, ICollapsibleNode)
            If c IsNot Nothing AndAlso c.IsCollapsible Then _nodes.Add(c)
            If node.ChildNodes Is Nothing OrElse Not unit.ShouldVisitChildNodesForOutlining(node) Then Return
            For i As Integer = 0 To node.ChildNodes.Count - 1
                If node.ChildNodes(i) IsNot Nothing Then Visit(node.ChildNodes(i), unit)
            Next
        End Sub
    End Class

    ''' <summary>Runs semantic parses; in this library they run at once on the calling thread.</summary>
    Public NotInheritable Class SemanticParserService
        Private Shared _running As Boolean

        Private Sub New()
        End Sub

        Public Shared Sub Start()
            _running = True
        End Sub

        Public Shared Sub [Stop]()
            _running = False
        End Sub

        Public Shared ReadOnly Property IsRunning() As Boolean
            Get
                Return _running
            End Get
        End Property
    End Class

End Namespace
