Imports ActiproSoftware.SyntaxEditor
Imports PSP.SimpleLanguage.Ast

Namespace SimpleLanguage.Ast
''' <summary>
''' Represents the ReturnStatement node in the Simple language.
''' </summary>
Public Class ReturnStatement
    Inherits Statement

    ''' <summary>
    ''' Represents the ID used to identify the context of the Expression property.
    ''' </summary>
    Public Const ExpressionContextID As Byte = 5

    ''' <summary>
    ''' Represents the base ID used to identify the context of properties and methods for the ReturnStatement.
    ''' </summary>
    ''' <remarks>Derived classes must use this ID as a base part of their total ID.</remarks>
    Protected Const ReturnStatementContextIDBase As Byte = 6

    ''' <summary>
    ''' Initializes a new instance of the ReturnStatementclass.
    ''' </summary>
    Public Sub New(ByVal expression As Expression, ByVal textRange As TextRange)
        MyBase.New(textRange)
        ' The returned expression goes under context ID 5, and the getter reads it back from
        ' there.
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
            ' The expression is the only defined child. Returning False from OnVisiting skips it.
            If ChildNodeCount > 0 Then AcceptChildren(visitor, ChildNodes)
        End If

        visitor.OnVisited(Me)
    End Sub

    Public Overrides ReadOnly Property NodeType() As SimpleNodeType
        Get
            Return Ast.SimpleNodeType.ReturnStatement
        End Get
    End Property

    ''' <summary>
    ''' Gets or sets the Expression for this node.
    ''' </summary>
    Public Property Expression() As Expression
        Get
            Dim value As IAstNode = GetChildNode(ReturnStatement.ExpressionContextID)
            ' Returns Nothing when the statement has no expression set.
            If TypeOf value Is Expression Then Return CType(value, Expression)

            Return Nothing
        End Get
        Set(ByVal value As Expression)
            ChildNodes.Replace(value, ReturnStatement.ExpressionContextID)
        End Set
    End Property

    Public Overrides ReadOnly Property DisplayText() As String
        Get
            ' This is a fixed label; the returned expression does not appear in it.
            Return "Return"
        End Get
    End Property
End Class
End Namespace
