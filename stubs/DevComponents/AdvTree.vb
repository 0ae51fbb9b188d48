' Replacement for the DevComponents AdvTree library: a tree of nodes with cells, images, check boxes,
' selection and drag and drop, shown by a WinForms TreeView inside the control.

Imports System.Collections.ObjectModel
Imports DevComponents.DotNetBar

Namespace DevComponents.AdvTree

    Public Enum eNodeExpandVisibility
        Auto
        Visible
    End Enum

    Public Enum eExpandButtonType
        Ellipse
        Triangle
    End Enum

    Public Enum eTreeAction
        Code
        Mouse
        Keyboard
        Expand
        Collapse
    End Enum

    ''' <summary>One cell of a node; the first cell holds the node's own text.</summary>
    Public Class Cell
        Friend _node As Node
        Private _text As String = ""

        Public Sub New()
        End Sub

        Public Sub New(text As String)
            _text = text
        End Sub

        Public Property Tag As Object
        Public Property Name As String = ""
        Public Property Tooltip As String = ""

        Public Property Text As String
            Get
                If _node IsNot Nothing AndAlso _node.Cells.IndexOf(Me) = 0 Then Return _node.Text
                Return _text
            End Get
            Set(value As String)
                _text = value
                If _node IsNot Nothing Then
                    If _node.Cells.IndexOf(Me) = 0 Then _node.Text = value Else _node.UpdateText()
                End If
            End Set
        End Property

        Public Property Checked As Boolean
            Get
                Return _node IsNot Nothing AndAlso _node.Checked
            End Get
            Set(value As Boolean)
                If _node IsNot Nothing Then _node.Checked = value
            End Set
        End Property

        Public ReadOnly Property Parent As Node
            Get
                Return _node
            End Get
        End Property
    End Class

    Public Class CellCollection
        Inherits Collection(Of Cell)

        Private ReadOnly _node As Node

        Friend Sub New(node As Node)
            _node = node
        End Sub

        Public Sub AddRange(cells As Cell())
            For Each c In cells
                Add(c)
            Next
        End Sub

        Protected Overrides Sub InsertItem(index As Integer, item As Cell)
            MyBase.InsertItem(index, item)
            item._node = _node
            _node.UpdateText()
        End Sub

        Protected Overrides Sub RemoveItem(index As Integer)
            MyBase.RemoveItem(index)
            _node.UpdateText()
        End Sub
    End Class

    ''' <summary>The child nodes of a tree or of a node.</summary>
    Public Class NodeCollection
        Inherits Collection(Of Node)

        Private ReadOnly _ownerNode As Node
        Private ReadOnly _ownerTree As AdvTree

        Friend Sub New(owner As Node)
            _ownerNode = owner
        End Sub

        Friend Sub New(owner As AdvTree)
            _ownerTree = owner
        End Sub

        Private ReadOnly Property TreeNodes As TreeNodeCollection
            Get
                If _ownerNode IsNot Nothing Then Return _ownerNode.TreeNode.Nodes
                Return _ownerTree.View.Nodes
            End Get
        End Property

        Public Overloads Function Add(node As Node) As Integer
            MyBase.Add(node)
            Return Count - 1
        End Function

        Public Sub AddRange(nodes As Node())
            For Each n In nodes
                Add(n)
            Next
        End Sub

        ''' <summary>Sorts count nodes from index on with the comparer.</summary>
        Public Sub Sort(index As Integer, count As Integer, comparer As IComparer)
            Dim part = Me.Skip(index).Take(count).ToArray()
            Array.Sort(part, comparer)
            For Each n In part
                Remove(n)
            Next
            For k = 0 To part.Length - 1
                Insert(index + k, part(k))
            Next
        End Sub

        Protected Overrides Sub InsertItem(index As Integer, item As Node)
            If item.Parent IsNot Nothing OrElse item.TreeNode.TreeView IsNot Nothing Then item.Remove()
            If _ownerNode IsNot Nothing Then _ownerNode.RemovePlaceholder()
            MyBase.InsertItem(index, item)
            item._parent = _ownerNode
            item._ownerCollection = Me
            TreeNodes.Insert(index, item.TreeNode)
            item.Attached()
        End Sub

        Protected Overrides Sub RemoveItem(index As Integer)
            Dim n = Me(index)
            MyBase.RemoveItem(index)
            n._parent = Nothing
            n._ownerCollection = Nothing
            n.TreeNode.Remove()
            ' A node emptied this way shows its expand mark again, as after Clear.
            If _ownerNode IsNot Nothing AndAlso Count = 0 Then _ownerNode.UpdatePlaceholder()
        End Sub

        Protected Overrides Sub ClearItems()
            For Each n In Me
                n._parent = Nothing
                n._ownerCollection = Nothing
            Next
            MyBase.ClearItems()
            TreeNodes.Clear()
            If _ownerNode IsNot Nothing Then _ownerNode.UpdatePlaceholder()
        End Sub

        Protected Overrides Sub SetItem(index As Integer, item As Node)
            RemoveItem(index)
            InsertItem(index, item)
        End Sub

        Friend ReadOnly Property Tree As AdvTree
            Get
                If _ownerTree IsNot Nothing Then Return _ownerTree
                Return _ownerNode.TreeControl
            End Get
        End Property
    End Class

    ''' <summary>A node of the tree.</summary>
    Public Class Node
        Friend ReadOnly TreeNode As New TreeNode
        Friend _parent As Node
        Friend _ownerCollection As NodeCollection
        Private ReadOnly _nodes As NodeCollection
        Private ReadOnly _cells As CellCollection
        Private _text As String = ""
        Private _image As Image
        Private _expandVisibility As eNodeExpandVisibility
        Private _checkBoxVisible As Boolean
        Private _placeholder As TreeNode

        Public Sub New()
            TreeNode.Tag = Me
            _nodes = New NodeCollection(Me)
            _cells = New CellCollection(Me)
            _cells.Add(New Cell)
        End Sub

        Public Sub New(text As String)
            Me.New()
            Me.Text = text
        End Sub

        Public Property Tag As Object
        ''' <summary>
        ''' CheckBoxThreeState is kept for copying but never applied. The WinForms TreeView check
        ''' box has only two states, so no node shows an indeterminate state in this stub.
        ''' </summary>
        Public Property CheckBoxThreeState As Boolean

        Public ReadOnly Property Nodes As NodeCollection
            Get
                Return _nodes
            End Get
        End Property

        Public ReadOnly Property Cells As CellCollection
            Get
                Return _cells
            End Get
        End Property

        Public Property Name As String
            Get
                Return TreeNode.Name
            End Get
            Set(value As String)
                TreeNode.Name = value
            End Set
        End Property

        Public Property Text As String
            Get
                Return _text
            End Get
            Set(value As String)
                _text = If(value, "")
                UpdateText()
            End Set
        End Property

        ''' <summary>The shown text: the node text followed by the texts of its other cells.</summary>
        Friend Sub UpdateText()
            ' Each further cell's text is added to the node's single row after four spaces.
            ' AdvTree, by contrast, lays cells out in separate columns.
            Dim t = _text
            For k = 1 To _cells.Count - 1
                t &= "    " & _cells(k).Text
            Next
            TreeNode.Text = t
        End Sub

        Public Property Tooltip As String
            Get
                Return TreeNode.ToolTipText
            End Get
            Set(value As String)
                TreeNode.ToolTipText = value
            End Set
        End Property

        Public Property ImageIndex As Integer
            Get
                Return TreeNode.ImageIndex
            End Get
            Set(value As Integer)
                TreeNode.ImageIndex = value
                If TreeNode.SelectedImageIndex < 0 Then TreeNode.SelectedImageIndex = value
            End Set
        End Property

        Public Property SelectedImageIndex As Integer
            Get
                Return TreeNode.SelectedImageIndex
            End Get
            Set(value As Integer)
                TreeNode.SelectedImageIndex = value
            End Set
        End Property

        Public Property Image As Image
            Get
                Return _image
            End Get
            Set(value As Image)
                _image = value
                ApplyImage()
            End Set
        End Property

        Friend Sub ApplyImage()
            Dim t = TreeControl
            If _image Is Nothing OrElse t Is Nothing Then Return
            Dim key = t.ImageKeyFor(_image)
            TreeNode.ImageKey = key
            TreeNode.SelectedImageKey = key
        End Sub

        Public Property Checked As Boolean
            Get
                Return TreeNode.Checked
            End Get
            Set(value As Boolean)
                TreeNode.Checked = value
            End Set
        End Property

        Public Property CheckBoxVisible As Boolean
            Get
                Return _checkBoxVisible
            End Get
            Set(value As Boolean)
                _checkBoxVisible = value
                Dim t = TreeControl
                ' WinForms check boxes are on or off for the whole TreeView, so making one node's
                ' box visible shows boxes on every node of the tree. AdvTree shows them per node.
                If value AndAlso t IsNot Nothing Then t.View.CheckBoxes = True
            End Set
        End Property

        Public Property ExpandVisibility As eNodeExpandVisibility
            Get
                Return _expandVisibility
            End Get
            Set(value As eNodeExpandVisibility)
                _expandVisibility = value
                UpdatePlaceholder()
            End Set
        End Property

        ''' <summary>A node that should show its expand mark before it has children gets a hidden empty child.</summary>
        Friend Sub UpdatePlaceholder()
            If _expandVisibility = eNodeExpandVisibility.Visible AndAlso _nodes.Count = 0 Then
                If _placeholder Is Nothing Then
                    _placeholder = New TreeNode("")
                    TreeNode.Nodes.Add(_placeholder)
                End If
            Else
                RemovePlaceholder()
            End If
        End Sub

        Friend Sub RemovePlaceholder()
            If _placeholder IsNot Nothing Then
                _placeholder.Remove()
                _placeholder = Nothing
            End If
        End Sub

        Private _expanded As Boolean

        Public Property Expanded As Boolean
            Get
                If TreeNode.TreeView IsNot Nothing Then Return TreeNode.IsExpanded
                Return _expanded
            End Get
            Set(value As Boolean)
                _expanded = value
                If value Then TreeNode.Expand() Else TreeNode.Collapse(True)
            End Set
        End Property

        Public ReadOnly Property IsExpanded As Boolean
            Get
                Return Expanded
            End Get
        End Property

        Public Sub Expand()
            Expanded = True
        End Sub

        Public Sub Collapse()
            Expanded = False
        End Sub

        Public Sub ExpandAll()
            Expanded = True
            For Each n In _nodes
                n.ExpandAll()
            Next
        End Sub

        Public Sub CollapseAll()
            For Each n In _nodes
                n.CollapseAll()
            Next
            Expanded = False
        End Sub

        Public ReadOnly Property Parent As Node
            Get
                Return _parent
            End Get
        End Property

        Public ReadOnly Property TreeControl As AdvTree
            Get
                Dim n = Me
                While n._parent IsNot Nothing
                    n = n._parent
                End While
                If n._ownerCollection Is Nothing Then Return Nothing
                Return n._ownerCollection.Tree
            End Get
        End Property

        Public ReadOnly Property Index As Integer
            Get
                If _ownerCollection Is Nothing Then Return -1
                Return _ownerCollection.IndexOf(Me)
            End Get
        End Property

        Public ReadOnly Property NextNode As Node
            Get
                Dim i = Index
                If i < 0 OrElse i + 1 >= _ownerCollection.Count Then Return Nothing
                Return _ownerCollection(i + 1)
            End Get
        End Property

        Public ReadOnly Property PrevNode As Node
            Get
                Dim i = Index
                If i <= 0 Then Return Nothing
                Return _ownerCollection(i - 1)
            End Get
        End Property

        Public ReadOnly Property HasChildNodes As Boolean
            Get
                Return _nodes.Count > 0
            End Get
        End Property

        ''' <summary>The texts of the node and its parents, joined by the tree's path separator.</summary>
        Public ReadOnly Property FullPath As String
            Get
                Dim sep = "\"
                Dim t = TreeControl
                If t IsNot Nothing Then sep = t.PathSeparator
                If _parent Is Nothing Then Return Text
                Return _parent.FullPath & sep & Text
            End Get
        End Property

        Public ReadOnly Property Bounds As Rectangle
            Get
                Return TreeNode.Bounds
            End Get
        End Property

        Public Sub EnsureVisible()
            TreeNode.EnsureVisible()
        End Sub

        Public Sub BeginEdit()
            Dim t = TreeControl
            If t IsNot Nothing Then t.View.LabelEdit = True
            TreeNode.BeginEdit()
        End Sub

        ''' <summary>Takes the node out of its tree or parent.</summary>
        Public Sub Remove()
            If _ownerCollection IsNot Nothing Then
                _ownerCollection.Remove(Me)
            Else
                TreeNode.Remove()
            End If
        End Sub

        ''' <summary>A copy of the node and all nodes below it.</summary>
        Public Function DeepCopy() As Node
            Dim n As New Node(Text)
            n.Name = Name
            n.Tag = Tag
            n.Image = Image
            n.ImageIndex = ImageIndex
            n.SelectedImageIndex = SelectedImageIndex
            n.CheckBoxVisible = CheckBoxVisible
            n.CheckBoxThreeState = CheckBoxThreeState
            n.Checked = Checked
            n.Tooltip = Tooltip
            n.ExpandVisibility = ExpandVisibility
            For k = 1 To _cells.Count - 1
                n.Cells.Add(New Cell(_cells(k).Text))
            Next
            For Each c In _nodes
                n.Nodes.Add(c.DeepCopy())
            Next
            Return n
        End Function

        ''' <summary>Called when the node enters a tree: applies what needs the tree.</summary>
        Friend Sub Attached()
            Dim t = TreeControl
            If t Is Nothing Then Return
            If _checkBoxVisible Then t.View.CheckBoxes = True
            ApplyImage()
            If _expanded Then TreeNode.Expand()
            For Each c In _nodes
                c.Attached()
            Next
        End Sub

        Public Overrides Function ToString() As String
            Return Text
        End Function
    End Class

    Public Class ColumnHeader
        Public Property Text As String = ""
        Public Property Name As String = ""
        Public Property Width As Integer
    End Class

    ' ---------------------------------------------------------------- event arguments

    Public Class AdvTreeNodeEventArgs
        Inherits EventArgs
        Public ReadOnly Property Action As eTreeAction
        Public ReadOnly Property Node As Node
        Public Sub New(action As eTreeAction, node As Node)
            Me.Action = action
            Me.Node = node
        End Sub
    End Class
    Public Delegate Sub AdvTreeNodeEventHandler(sender As Object, e As AdvTreeNodeEventArgs)

    Public Class AdvTreeNodeCancelEventArgs
        Inherits AdvTreeNodeEventArgs
        Public Property Cancel As Boolean
        Public Sub New(action As eTreeAction, node As Node)
            MyBase.New(action, node)
        End Sub
    End Class
    Public Delegate Sub AdvTreeNodeCancelEventHandler(sender As Object, e As AdvTreeNodeCancelEventArgs)

    Public Class AdvTreeCellEventArgs
        Inherits EventArgs
        Public ReadOnly Property Action As eTreeAction
        Public ReadOnly Property Cell As Cell
        Public Sub New(action As eTreeAction, cell As Cell)
            Me.Action = action
            Me.Cell = cell
        End Sub
    End Class
    Public Delegate Sub AdvTreeCellEventHandler(sender As Object, e As AdvTreeCellEventArgs)

    Public Class TreeNodeMouseEventArgs
        Inherits MouseEventArgs
        Public ReadOnly Property Node As Node
        Public Sub New(node As Node, button As MouseButtons, clicks As Integer, delta As Integer, x As Integer, y As Integer)
            MyBase.New(button, clicks, x, y, delta)
            Me.Node = node
        End Sub
    End Class
    Public Delegate Sub TreeNodeMouseEventHandler(sender As Object, e As TreeNodeMouseEventArgs)

    Public Class TreeDragDropEventArgs
        Inherits AdvTreeNodeCancelEventArgs
        Public ReadOnly Property OldParentNode As Node
        Public Property NewParentNode As Node
        Public Property InsertPosition As Integer
        Public Sub New(action As eTreeAction, node As Node, oldParent As Node, newParent As Node, insertPosition As Integer)
            MyBase.New(action, node)
            OldParentNode = oldParent
            NewParentNode = newParent
            Me.InsertPosition = insertPosition
        End Sub
    End Class
    Public Delegate Sub TreeDragDropEventHandler(sender As Object, e As TreeDragDropEventArgs)

    Public Class TreeDragFeedbackEventArgs
        Inherits EventArgs
        Public Property ParentNode As Node
        Public Property InsertPosition As Integer
        Public Property Effect As DragDropEffects
        Public ReadOnly Property DragNode As Node
        Public Sub New(parentNode As Node, insertPosition As Integer, dragNode As Node, effect As DragDropEffects)
            Me.ParentNode = parentNode
            Me.InsertPosition = insertPosition
            Me.DragNode = dragNode
            Me.Effect = effect
        End Sub
    End Class
    Public Delegate Sub TreeDragFeedbackEventHandler(sender As Object, e As TreeDragFeedbackEventArgs)

    ''' <summary>The tree control.</summary>
    <ToolboxItem(False)> _
    Public Class AdvTree
        Inherits Control
        Implements ISupportInitialize

        Friend ReadOnly View As New TreeView
        Private ReadOnly _nodes As NodeCollection
        Private ReadOnly _images As New ImageList
        Private ReadOnly _imageKeys As New Dictionary(Of Image, String)
        Private _imageList As ImageList
        Private _hoverNode As Node

        Public Event AfterNodeSelect As AdvTreeNodeEventHandler
        Public Event BeforeExpand As AdvTreeNodeCancelEventHandler
        Public Event AfterExpand As AdvTreeNodeEventHandler
        Public Event BeforeCollapse As AdvTreeNodeCancelEventHandler
        Public Event AfterCollapse As AdvTreeNodeEventHandler
        Public Event AfterCheck As AdvTreeCellEventHandler
        Public Event NodeMouseDown As TreeNodeMouseEventHandler
        Public Event NodeMouseUp As TreeNodeMouseEventHandler
        Public Event NodeMouseHover As TreeNodeMouseEventHandler
        Public Event BeforeNodeDrop As TreeDragDropEventHandler
        Public Event NodeDragFeedback As TreeDragFeedbackEventHandler

        Public Sub New()
            _nodes = New NodeCollection(Me)
            _images.ColorDepth = ColorDepth.Depth32Bit
            _images.ImageSize = New Size(16, 16)
            View.Dock = DockStyle.Fill
            View.HideSelection = False
            View.ShowNodeToolTips = True
            View.ImageList = _images
            Controls.Add(View)
            AddHandler View.AfterSelect, Sub(s, e) RaiseEvent AfterNodeSelect(Me, New AdvTreeNodeEventArgs(ActionOf(e.Action), NodeOf(e.Node)))
            AddHandler View.BeforeExpand, Sub(s, e)
                                              Dim n = NodeOf(e.Node)
                                              Dim a As New AdvTreeNodeCancelEventArgs(eTreeAction.Expand, n)
                                              RaiseEvent BeforeExpand(Me, a)
                                              e.Cancel = a.Cancel
                                              ' Expanded, the node shows its children only: without any, no empty row.
                                              If n IsNot Nothing AndAlso Not a.Cancel Then n.RemovePlaceholder()
                                          End Sub
            AddHandler View.AfterExpand, Sub(s, e) RaiseEvent AfterExpand(Me, New AdvTreeNodeEventArgs(eTreeAction.Expand, NodeOf(e.Node)))
            AddHandler View.BeforeCollapse, Sub(s, e)
                                                Dim a As New AdvTreeNodeCancelEventArgs(eTreeAction.Collapse, NodeOf(e.Node))
                                                RaiseEvent BeforeCollapse(Me, a)
                                                e.Cancel = a.Cancel
                                            End Sub
            AddHandler View.AfterCollapse, Sub(s, e) RaiseEvent AfterCollapse(Me, New AdvTreeNodeEventArgs(eTreeAction.Collapse, NodeOf(e.Node)))
            AddHandler View.AfterCheck, Sub(s, e)
                                            Dim n = NodeOf(e.Node)
                                            If n IsNot Nothing Then RaiseEvent AfterCheck(Me, New AdvTreeCellEventArgs(ActionOf(e.Action), n.Cells(0)))
                                        End Sub
            AddHandler View.NodeMouseHover, Sub(s, e)
                                                Dim p = View.PointToClient(MousePosition)
                                                RaiseEvent NodeMouseHover(Me, New TreeNodeMouseEventArgs(NodeOf(e.Node), MouseButtons.None, 0, 0, p.X, p.Y))
                                            End Sub
            AddHandler View.MouseDown, Sub(s, e)
                                           Dim tn = View.GetNodeAt(e.Location)
                                           If tn IsNot Nothing AndAlso e.Button = MouseButtons.Right Then View.SelectedNode = tn
                                           If tn IsNot Nothing Then RaiseEvent NodeMouseDown(Me, NodeArgs(NodeOf(tn), e))
                                           OnMouseDown(e)
                                       End Sub
            AddHandler View.MouseUp, Sub(s, e)
                                         Dim tn = View.GetNodeAt(e.Location)
                                         If tn IsNot Nothing Then RaiseEvent NodeMouseUp(Me, NodeArgs(NodeOf(tn), e))
                                         OnMouseUp(e)
                                     End Sub
            AddHandler View.MouseMove, Sub(s, e) OnMouseMove(e)
            AddHandler View.MouseLeave, Sub(s, e) OnMouseLeave(e)
            AddHandler View.MouseEnter, Sub(s, e) OnMouseEnter(e)
            AddHandler View.Click, Sub(s, e) OnClick(e)
            AddHandler View.DoubleClick, Sub(s, e) OnDoubleClick(e)
            AddHandler View.MouseClick, Sub(s, e) OnMouseClick(e)
            AddHandler View.MouseDoubleClick, Sub(s, e) OnMouseDoubleClick(e)
            AddHandler View.KeyDown, Sub(s, e) OnKeyDown(e)
            AddHandler View.KeyUp, Sub(s, e) OnKeyUp(e)
            AddHandler View.KeyPress, Sub(s, e) OnKeyPress(e)
            AddHandler View.LostFocus, Sub(s, e) OnLostFocus(e)
            AddHandler View.GotFocus, Sub(s, e) OnGotFocus(e)
            AddHandler View.AfterLabelEdit, Sub(s, e)
                                                Dim n = NodeOf(e.Node)
                                                If n IsNot Nothing AndAlso e.Label IsNot Nothing AndAlso Not e.CancelEdit Then n.Text = e.Label
                                            End Sub
            AddHandler View.ItemDrag, AddressOf ViewItemDrag
            AddHandler View.DragOver, AddressOf ViewDragOver
            AddHandler View.DragDrop, AddressOf ViewDragDrop
            AddHandler View.DragEnter, Sub(s, e) OnDragEnter(e)
        End Sub

        Private Shared Function ActionOf(a As TreeViewAction) As eTreeAction
            Select Case a
                Case TreeViewAction.ByMouse : Return eTreeAction.Mouse
                Case TreeViewAction.ByKeyboard : Return eTreeAction.Keyboard
                Case TreeViewAction.Expand : Return eTreeAction.Expand
                Case TreeViewAction.Collapse : Return eTreeAction.Collapse
            End Select
            Return eTreeAction.Code
        End Function

        Private Shared Function NodeOf(tn As TreeNode) As Node
            If tn Is Nothing Then Return Nothing
            Return TryCast(tn.Tag, Node)
        End Function

        Private Shared Function NodeArgs(n As Node, e As MouseEventArgs) As TreeNodeMouseEventArgs
            Return New TreeNodeMouseEventArgs(n, e.Button, e.Clicks, e.Delta, e.X, e.Y)
        End Function

        Public ReadOnly Property Nodes As NodeCollection
            Get
                Return _nodes
            End Get
        End Property

        ''' <summary>
        ''' BackgroundStyle, NodeStyle and Styles are only stored in this stub, so setting them has
        ''' no visible effect, unlike AdvTree, which draws with its styles.
        ''' </summary>
        Public Property BackgroundStyle As New ElementStyle
        Public Property NodeStyle As ElementStyle
        Public ReadOnly Property Styles As New ElementStyleCollection
        ''' <summary>
        ''' Columns, ColumnsVisible, AllowUserToResizeColumns and GridColumnLines are kept but never
        ''' read, so no column headers or grid lines appear in this stub, unlike AdvTree.
        ''' </summary>
        Public ReadOnly Property Columns As New List(Of ColumnHeader)
        Public Property ColumnsVisible As Boolean
        Public Property AllowUserToResizeColumns As Boolean
        Public Property GridColumnLines As Boolean
        ''' <summary>
        ''' ExpandButtonType is stored but ignored, so the TreeView always draws its own expand
        ''' marks.
        ''' </summary>
        Public Property ExpandButtonType As eExpandButtonType
        ''' <summary>
        ''' LicenseKey is accepted and never checked in this stub.
        ''' </summary>
        Public Property LicenseKey As String = ""
        ''' <summary>
        ''' DragDropNodeCopyEnabled has no effect in this stub. The drag offers Copy, but the
        ''' feedback effect is only Move or None, and a drop always moves the node.
        ''' </summary>
        Public Property DragDropNodeCopyEnabled As Boolean
        ''' <summary>
        ''' MultiSelect is stored only. The inner TreeView keeps a single SelectedNode, so selecting
        ''' more than one node is not possible in this stub, unlike AdvTree.
        ''' </summary>
        Public Property MultiSelect As Boolean

        Public Property DragDropEnabled As Boolean
            Get
                Return View.AllowDrop
            End Get
            Set(value As Boolean)
                View.AllowDrop = value
            End Set
        End Property

        Public Overrides Property AllowDrop As Boolean
            Get
                Return MyBase.AllowDrop
            End Get
            Set(value As Boolean)
                MyBase.AllowDrop = value
                View.AllowDrop = value OrElse DragDropEnabled
            End Set
        End Property

        Public Property PathSeparator As String
            Get
                Return View.PathSeparator
            End Get
            Set(value As String)
                View.PathSeparator = value
            End Set
        End Property

        Public Overrides Property BackColor As Color
            Get
                Return View.BackColor
            End Get
            Set(value As Color)
                View.BackColor = value
            End Set
        End Property

        Public Overrides Property ContextMenuStrip As ContextMenuStrip
            Get
                Return View.ContextMenuStrip
            End Get
            Set(value As ContextMenuStrip)
                View.ContextMenuStrip = value
            End Set
        End Property

        ''' <summary>Images for ImageIndex; images given per node are added to the tree's own list.</summary>
        Public Property ImageList As ImageList
            Get
                Return _imageList
            End Get
            Set(value As ImageList)
                _imageList = value
                _images.Images.Clear()
                _imageKeys.Clear()
                If value IsNot Nothing Then
                    _images.ImageSize = value.ImageSize
                    For k = 0 To value.Images.Count - 1
                        _images.Images.Add(value.Images(k))
                    Next
                End If
            End Set
        End Property

        Friend Function ImageKeyFor(img As Image) As String
            Dim key As String = Nothing
            If Not _imageKeys.TryGetValue(img, key) Then
                key = "img" & _imageKeys.Count
                _images.Images.Add(key, img)
                _imageKeys(img) = key
            End If
            Return key
        End Function

        Public Property SelectedNode As Node
            Get
                Return NodeOf(View.SelectedNode)
            End Get
            Set(value As Node)
                View.SelectedNode = If(value Is Nothing, Nothing, value.TreeNode)
            End Set
        End Property

        ''' <summary>Index of the selected node among the tree's top nodes, or -1.</summary>
        Public Property SelectedIndex As Integer
            Get
                Dim n = SelectedNode
                If n Is Nothing Then Return -1
                Return n.Index
            End Get
            Set(value As Integer)
                If value >= 0 AndAlso value < _nodes.Count Then SelectedNode = _nodes(value) Else SelectedNode = Nothing
            End Set
        End Property

        Public Function GetNodeAt(x As Integer, y As Integer) As Node
            Return NodeOf(View.GetNodeAt(x, y))
        End Function

        Public Function GetNodeAt(p As Point) As Node
            Return NodeOf(View.GetNodeAt(p))
        End Function

        Public Sub ExpandAll()
            View.ExpandAll()
        End Sub

        Public Sub CollapseAll()
            View.CollapseAll()
        End Sub

        ''' <summary>
        ''' BeginInit and EndInit do nothing in this stub, so properties set during designer
        ''' initialization take effect at once rather than being batched until EndInit.
        ''' </summary>
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

        Public Sub BeginUpdate()
            View.BeginUpdate()
        End Sub

        Public Sub EndUpdate()
            View.EndUpdate()
        End Sub

        Public Sub RecalcLayout()
            View.Refresh()
        End Sub

        ' ------------------------------------------------------------ moving nodes by drag and drop

        Private Sub ViewItemDrag(sender As Object, e As ItemDragEventArgs)
            If Not DragDropEnabled Then Return
            Dim n = NodeOf(TryCast(e.Item, TreeNode))
            If n IsNot Nothing Then View.DoDragDrop(n, DragDropEffects.Move Or DragDropEffects.Copy)
        End Sub

        Private Function DraggedNode(e As DragEventArgs) As Node
            If e.Data Is Nothing OrElse Not e.Data.GetDataPresent(GetType(Node)) Then Return Nothing
            Return DirectCast(e.Data.GetData(GetType(Node)), Node)
        End Function

        Private Function IsBelow(n As Node, ancestor As Node) As Boolean
            Dim p = n
            While p IsNot Nothing
                If p Is ancestor Then Return True
                p = p.Parent
            End While
            Return False
        End Function

        Private Sub ViewDragOver(sender As Object, e As DragEventArgs)
            Dim drag = DraggedNode(e)
            If drag Is Nothing Then
                OnDragOver(e)
                Return
            End If
            Dim target = NodeOf(View.GetNodeAt(View.PointToClient(New Point(e.X, e.Y))))
            Dim effect = If(target IsNot Nothing AndAlso IsBelow(target, drag), DragDropEffects.None, DragDropEffects.Move)
            Dim f As New TreeDragFeedbackEventArgs(target, If(target Is Nothing, _nodes.Count, target.Nodes.Count), drag, effect)
            RaiseEvent NodeDragFeedback(Me, f)
            e.Effect = f.Effect
        End Sub

        Private Sub ViewDragDrop(sender As Object, e As DragEventArgs)
            Dim drag = DraggedNode(e)
            If drag Is Nothing Then
                OnDragDrop(e)
                Return
            End If
            Dim target = NodeOf(View.GetNodeAt(View.PointToClient(New Point(e.X, e.Y))))
            If target IsNot Nothing AndAlso IsBelow(target, drag) Then Return
            Dim a As New TreeDragDropEventArgs(eTreeAction.Mouse, drag, drag.Parent, target, If(target Is Nothing, _nodes.Count, target.Nodes.Count))
            RaiseEvent BeforeNodeDrop(Me, a)
            If a.Cancel Then Return
            ' The drop always moves the very same node object to its new place; no copy is made
            ' here whatever the drag effect or DragDropNodeCopyEnabled.
            drag.Remove()
            Dim into = If(a.NewParentNode Is Nothing, _nodes, a.NewParentNode.Nodes)
            into.Insert(Math.Min(Math.Max(0, a.InsertPosition), into.Count), drag)
            SelectedNode = drag
        End Sub
    End Class

End Namespace
