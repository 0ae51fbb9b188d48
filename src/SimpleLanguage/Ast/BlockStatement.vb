Imports ActiproSoftware.SyntaxEditor
Imports PSP.SimpleLanguage.Ast

Namespace SimpleLanguage.Ast
''' <summary>
''' Represents the BlockStatement node in the Simple language.
''' </summary>
Public Class BlockStatement
    Inherits Statement

    ''' <summary>
    ''' Represents the ID used to identify the context of the Statement list.
    ''' </summary>
    Public Const StatementContextID As Byte = 5

    ''' <summary>
    ''' Represents the base ID used to identify the context of properties and methods for the BlockStatement.
    ''' </summary>
    ''' <remarks>Derived classes must use this ID as a base part of their total ID.</remarks>
    Protected Const BlockStatementContextIDBase As Byte = 6

    ''' <summary>
    ''' Initializes a new instance of the class.
    ''' </summary>
    Sub New()
        ' Empty
    End Sub

    ''' <summary>
    ''' Initializes a new instance of the class.
    ''' </summary>
    Sub New(ByVal textRange As TextRange)
        ' Statements are added afterwards through Statements, not through this constructor.
        MyBase.New(textRange)
    End Sub

    ''' <summary>
    ''' Accepts the specified visitor and performs relevant callbacks on it.
    ''' </summary>
    ''' <param name="visitor">An <see cref="AstVisitor"/> instance to accept.</param>
    ''' <remarks>This method is not useful for application use.  It is used internally by the parser/visitor framework.</remarks>
    Protected Overrides Sub AcceptCore(ByVal visitor As AstVisitor)
        If visitor.OnVisiting(Me) Then
            ' The statements are the children under context ID 5. Returning False from OnVisiting
            ' skips all of them.
            If ChildNodeCount > 0 Then AcceptChildren(visitor, ChildNodes)
        End If

        visitor.OnVisited(Me)
    End Sub

    Public Overrides ReadOnly Property ImageIndex() As Integer
        Get
            Return 22
        End Get
    End Property

    ''' <summary>
    ''' Gets a <see cref="SimpleNodeType"/> value that specifies the type of this node.
    ''' </summary>
    ''' <value>See the <see cref="SimpleNodeType"/> enumeration for more details.</value>
    Public Overrides ReadOnly Property NodeType() As SimpleNodeType
        Get
            Return Ast.SimpleNodeType.BlockStatement
        End Get
    End Property

    ''' <summary>
    ''' Gets the list of the statement in the node.
    ''' </summary>
    Public ReadOnly Property Statements() As IAstNodeList
        Get
            ' A new wrapper is created on every call, so compare the list contents rather than the
            ' wrapper references.
            Return New AstNodeListWrapper(Me, BlockStatement.StatementContextID)
        End Get
    End Property

    Public Overrides ReadOnly Property DisplayText() As String
        Get
            ' This is a fixed label; nothing from the block's contents appears in the member list.
            Return "Block"
        End Get
    End Property

End Class
End Namespace
