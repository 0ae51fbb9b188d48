Imports ActiproSoftware.SyntaxEditor

Namespace SimpleLanguage.Ast
''' <summary>
''' Represents basic node functionality for the Simple language for use in the Actipro framework.
''' </summary>
''' <remarks>
''' The Actipro Abstract Syntax Tree (AST) framework is very different from traditional implementations.
''' For more information on how to create AST nodes, see the following topic in the help file or online documentation:
''' Creating an Abstract Syntax Tree.
''' </remarks>
Public MustInherit Class AstNode
    Inherits AstNodeBase

    ''' <summary>
    ''' Byte storage limits ContextID to the range 0 to 255.
    ''' </summary>
    Private nodeContextID As Byte

    ''' <summary>
    ''' Represents the base ID used to identify the context of properties and methods for an <see cref="AstNode"/>.
    ''' </summary>
    ''' <remarks>Derived classes must use this ID as a base part of their total ID.</remarks>
    Protected Const AstNodeContextIDBase As Byte = 5

    ''' <summary>
    ''' Accepts the specified visitor and performs relevant callbacks on it.
    ''' </summary>
    ''' <param name="visitor">An <see cref="AstVisitor"/> instance to accept.</param>
    Protected MustOverride Sub AcceptCore(ByVal visitor As AstVisitor)

    ''' <summary>
    ''' Initializes a new instance of the <see cref="AstNode"/> class.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Initializes a new instance of the <see cref="AstNode"/> class.
    ''' </summary>
    ''' <param name="textRange">The <see cref="TextRange"/> this node represents in the source text.</param>
    Public Sub New(ByVal textRange As TextRange)
        MyBase.New(textRange)
    End Sub

    ''' <summary>
    ''' Accepts the specified visitor and performs relevant callbacks on it.
    ''' </summary>
    ''' <param name="visitor">An <see cref="AstVisitor"/> instance to accept.</param>
    ''' <remarks>This method is not useful for application use.  It is used internally by the parser/visitor framework.</remarks>
    Public Sub Accept(ByVal visitor As AstVisitor)
        ' OnPostVisited runs even when OnPreVisiting returns False, so every pre call is paired
        ' with a post call.
        If visitor.OnPreVisiting(Me) Then AcceptCore(visitor)
        visitor.OnPostVisited(Me)
    End Sub

    ''' <summary>
    ''' Accepts a specific <see cref="IAstNode"/> child and performs relevant callbacks on it if it is an <see cref="AstNode"/>.
    ''' </summary>
    ''' <param name="visitor">An <see cref="AstVisitor"/> instance to accept.</param>
    ''' <param name="childNode">An child <see cref="IAstNode"/> instance to accept.</param>
    ''' <remarks>This method is not useful for application use.  It is used internally by the parser/visitor framework.</remarks>
    Public Sub AcceptChild(ByVal visitor As AstVisitor, ByVal childNode As AstNode)
        ' A missing child is not an error; nothing is visited for it.
        If (childNode Is Nothing) Then Return
        childNode.Accept(visitor)
    End Sub

    ''' <summary>
    ''' Accepts the specified visitor and performs relevant callbacks on all child nodes which are <see cref="AstNode"/> instances.
    ''' </summary>
    ''' <param name="visitor">An <see cref="AstVisitor"/> instance to accept.</param>
    ''' <param name="nodeList">An <see cref="IAstNodeList"/> to accept.</param>
    ''' <remarks>This method is not useful for application use.  It is used internally by the parser/visitor framework.</remarks>
    Public Sub AcceptChildren(ByVal visitor As AstVisitor, ByVal nodeList As IAstNodeList)
        ' A missing list is treated as empty.
        If nodeList Is Nothing Then Return
        For i As Integer = 0 To nodeList.Count - 1
            ' Items that are not AstNode are skipped, since only AstNode has Accept.
            If TypeOf nodeList.Item(i) Is AstNode Then CType(nodeList.Item(i), AstNode).Accept(visitor)
        Next
    End Sub

    ''' <summary>
    ''' Gets or sets the context identifier that identifies the context of the node to its parent.
    ''' </summary>
    ''' <value>The context identifier that identifies the context of the node to its parent.</value>
    Public Overrides Property ContextID() As Integer
        Get
            Return nodeContextID
        End Get
        Set(ByVal actualValue As Integer)
            ' Values outside 0 to 255 raise OverflowException under Visual Basic's default
            ' overflow checking. The getter widens the stored byte back to Integer.
            nodeContextID = CType(actualValue, Byte)
        End Set
    End Property

    ''' <summary>
    ''' Gets the index of the image to display for this node when it appears in an
    ''' <see cref="ActiproSoftware.SyntaxEditor.AstNodeComboBox"/>.
    ''' </summary>
    ''' <value>The index of the image to display for this node.</value>
    ''' <remarks>The index refers to the image list assigned to the combo box and defaults to a value of -1,
    ''' which displays no image.</remarks>
    Public Overrides ReadOnly Property ImageIndex() As Integer
        Get
            ' This is an index into the combo box's image list. Every subclass that does not
            ' override it shows this same image.
            Return 51
        End Get
    End Property

    ''' <summary>
    ''' Each concrete node returns its own value, so callers can tell node kinds apart without type
    ''' tests.
    ''' </summary>
    Public MustOverride ReadOnly Property NodeType() As SimpleNodeType

End Class
End Namespace
