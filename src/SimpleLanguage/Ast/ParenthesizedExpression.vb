Imports ActiproSoftware.SyntaxEditor
Imports PSP.SimpleLanguage.Ast

Namespace SimpleLanguage.Ast
''' <summary>
''' Represents the ParenthesizedExpression node in the Simple language.
''' </summary>
Public Class ParenthesizedExpression
    Inherits Expression

    ''' <summary>
    ''' Represents the ID used to identify the context of the Expression property.
    ''' </summary>
    Public Const ExpressionContextID As Byte = 5

    ''' <summary>
    ''' Represents the base ID used to identify the context of properties and methods for the parenthesized expression.
    ''' </summary>
    ''' <remarks>Derived classes must use this ID as a base part of their total ID.</remarks>
    Protected Const ParenthesizedExpressionContextIDBase As Byte = 6

    ''' <summary>
    ''' Initializes a new instance of the ParenthesizedExpressionclass.
    ''' </summary>
    Public Sub New(ByVal expression As Expression, ByVal textRange As TextRange)
        MyBase.New(textRange)
        ' The inner expression goes under context ID 5, and the getter reads it back from there.
        Me.Expression = expression
    End Sub

    ''' <summary>
    ''' Initializes a new instance of the class.
    ''' </summary>
    Public Sub New()
        'Empty
    End Sub

    ''' <summary>
    ''' Initializes a new instance of the class.
    ''' </summary>
    Public Sub New(ByVal textRange As TextRange)
        MyBase.New(textRange)
    End Sub

    ''' <summary>
    ''' Accepts the specified visitor and performs relevant callbacks on it.
    ''' </summary>
    ''' <param name="visitor">An <see cref="AstVisitor"/> instance to accept.</param>
    ''' <remarks>This method is not useful for application use.  It is used internally by the parser/visitor framework.</remarks>
    Protected Overrides Sub AcceptCore(ByVal visitor As AstVisitor)
        If visitor.OnVisiting(Me) Then
            ' The inner expression is the only defined child. Returning False from OnVisiting
            ' skips it.
            If ChildNodeCount > 0 Then AcceptChildren(visitor, ChildNodes)
        End If

        visitor.OnVisited(Me)
    End Sub

    Public Overrides ReadOnly Property NodeType() As SimpleNodeType
        Get
            Return Ast.SimpleNodeType.ParenthesizedExpression
        End Get
    End Property

    ''' <summary>
    ''' Gets or sets the Expression for this node.
    ''' </summary>
    Public Property Expression() As Expression
        Get
            Dim value As IAstNode = GetChildNode(ParenthesizedExpression.ExpressionContextID)
            ' Returns Nothing when no inner expression was set, or when the child there is not an
            ' Expression.
            If TypeOf value Is Expression Then Return CType(value, Expression)

            Return Nothing
        End Get
        Set(ByVal value As Expression)
            ChildNodes.Replace(value, ParenthesizedExpression.ExpressionContextID)
        End Set
    End Property

    Public Overrides ReadOnly Property DisplayText() As String
        Get
            ' This is a fixed label; the inner expression does not appear in it.
            Return "( Parenthesized Expression )"
        End Get
    End Property

End Class
End Namespace
