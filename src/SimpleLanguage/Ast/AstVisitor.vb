Namespace SimpleLanguage.Ast
''' <summary>
''' Represents basic visitor functionality for the Simple language for use in the Actipro framework.
''' </summary>
''' <remarks>
''' The Actipro Abstract Syntax Tree (AST) framework is very different from traditional implementations.
''' For more information on how to create an AstVisitor class, see the following topic in the help file or online documentation:
''' Creating an Abstract Syntax Tree.
''' </remarks>
Public MustInherit Class AstVisitor

    ''' <summary>
    ''' The event that is fired after the visitor has visited this node and its children.
    ''' </summary>
    Public Overridable Sub OnPostVisited(ByVal node As AstNode)

    End Sub

    ''' <summary>
    ''' The event that is fired before the visitor is visiting this node and its children.
    ''' </summary>
    Public Overridable Function OnPreVisiting(ByVal node As AstNode) As Boolean
        ' The default True lets every node go on to its type-specific OnVisiting. Returning False
        ' skips the node's OnVisiting, OnVisited and whole subtree, while OnPostVisited still
        ' fires.
        Return True
    End Function

    ''' <summary>
    ''' The event that is fired as the visitor visits the AssignmentStatement node.
    ''' </summary>
    ''' <param name="node">The AssignmentStatement node encapsulating the type.</param>
    Public Overridable Function OnVisiting(ByVal node As AssignmentStatement) As Boolean
        ' Each AcceptCore calls OnVisiting(Me) with Me typed as its own class, so the overload is
        ' picked at compile time. A new node type needs a new OnVisiting/OnVisited pair here.
        ' Returning False skips only that node's children; its OnVisited still runs.
        Return True
    End Function

    ''' <summary>
    ''' The event that is fired as the visitor visits the BinaryExpression node.
    ''' </summary>
    ''' <param name="node">The BinaryExpression node encapsulating the type.</param>
    Public Overridable Function OnVisiting(ByVal node As BinaryExpression) As Boolean
        Return True
    End Function

    ''' <summary>
    ''' The event that is fired as the visitor visits the BlockStatment node.
    ''' </summary>
    ''' <param name="node">The BlockStatment node encapsulating the type.</param>
    Public Overridable Function OnVisiting(ByVal node As BlockStatement) As Boolean
        Return True
    End Function

    ''' <summary>
    ''' The event that is fired as the visitor visits the Root node.
    ''' </summary>
    ''' <param name="node">The Root node encapsulating the type.</param>
    Public Overridable Function OnVisiting(ByVal node As CompilationUnit) As Boolean
        ' CompilationUnit is the root, so returning False here skips every function in the file.
        Return True
    End Function

    ''' <summary>
    ''' The event that is fired as the visitor visits the EmptyStatement node.
    ''' </summary>
    ''' <param name="node">The EmptyStatement node encapsulating the type.</param>
    Public Overridable Function OnVisiting(ByVal node As EmptyStatement) As Boolean
        Return True
    End Function

    ''' <summary>
    ''' The event that is fired as the visitor visits the FunctionAccessExpression node.
    ''' </summary>
    ''' <param name="node">The FunctionAccessExpression node encapsulating the type.</param>
    Public Overridable Function OnVisiting(ByVal node As FunctionAccessExpression) As Boolean
        Return True
    End Function

    ''' <summary>
    ''' The event that is fired as the visitor visits the FunctionDeclaration node.
    ''' </summary>
    ''' <param name="node">The FunctionDeclaration node encapsulating the type.</param>
    Public Overridable Function OnVisiting(ByVal node As FunctionDeclaration) As Boolean
        ' Returning False skips the function's name, parameters and block together, since they are
        ' all its children.
        Return True
    End Function

    ''' <summary>
    ''' The event that is fired as the visitor visits the Identifier node.
    ''' </summary>
    ''' <param name="node">The Identifier node encapsulating the type.</param>
    Public Overridable Function OnVisiting(ByVal node As Identifier) As Boolean
        Return True
    End Function

    ''' <summary>
    ''' The event that is fired as the visitor visits the NumberExpression node.
    ''' </summary>
    ''' <param name="node">The NumberExpression node encapsulating the type.</param>
    Public Overridable Function OnVisiting(ByVal node As NumberExpression) As Boolean
        Return True
    End Function

    ''' <summary>
    ''' The event that is fired as the visitor visits the ParenthesizedExpression node.
    ''' </summary>
    ''' <param name="node">The ParenthesizedExpression node encapsulating the type.</param>
    Public Overridable Function OnVisiting(ByVal node As ParenthesizedExpression) As Boolean
        ' Returning False skips the inner expression.
        Return True
    End Function

    ''' <summary>
    ''' The event that is fired as the visitor visits the ReturnStatement node.
    ''' </summary>
    ''' <param name="node">The ReturnStatement node encapsulating the type.</param>
    Public Overridable Function OnVisiting(ByVal node As ReturnStatement) As Boolean
        Return True
    End Function

    ''' <summary>
    ''' The event that is fired as the visitor visits the Simple Name node.
    ''' </summary>
    ''' <param name="node">The Simple Name node encapsulating the type.</param>
    Public Overridable Function OnVisiting(ByVal node As SimpleName) As Boolean
        ' SimpleName and Identifier are separate node types with separate overloads. Overriding
        ' one does not catch the other.
        Return True
    End Function

    ''' <summary>
    ''' The event that is fired as the visitor visits the VariableDeclarationStatement node.
    ''' </summary>
    ''' <param name="node">The VariableDeclarationStatement node encapsulating the type.</param>
    Public Overridable Function OnVisiting(ByVal node As VariableDeclarationStatement) As Boolean
        Return True
    End Function

#Region "OnVisited events"

    ''' <summary>
    ''' The OnVisited overloads run after the node's children, or right after OnVisiting when that
    ''' returned False. AcceptCore does not read their result, so returning False here does not stop
    ''' the walk. With an empty body, each returns False.
    ''' </summary>
    Public Overridable Function OnVisited(ByVal node As AssignmentStatement) As Boolean
    End Function

    Public Overridable Function OnVisited(ByVal node As BinaryExpression) As Boolean
    End Function

    Public Overridable Function OnVisited(ByVal node As BlockStatement) As Boolean
    End Function

    Public Overridable Function OnVisited(ByVal node As CompilationUnit) As Boolean
    End Function

    Public Overridable Function OnVisited(ByVal node As EmptyStatement) As Boolean
    End Function

    Public Overridable Function OnVisited(ByVal node As FunctionAccessExpression) As Boolean
    End Function

    Public Overridable Function OnVisited(ByVal node As FunctionDeclaration) As Boolean
    End Function

    Public Overridable Function OnVisited(ByVal node As Identifier) As Boolean
    End Function

    Public Overridable Function OnVisited(ByVal node As NumberExpression) As Boolean
    End Function

    Public Overridable Function OnVisited(ByVal node As ParenthesizedExpression) As Boolean
    End Function

    Public Overridable Function OnVisited(ByVal node As ReturnStatement) As Boolean
    End Function

    Public Overridable Function OnVisited(ByVal node As SimpleName) As Boolean
    End Function

    Public Overridable Function OnVisited(ByVal node As VariableDeclarationStatement) As Boolean
    End Function

#End Region

End Class
End Namespace
