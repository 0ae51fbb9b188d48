Imports ActiproSoftware.SyntaxEditor
Imports PSP.SimpleLanguage.Ast

Namespace SimpleLanguage.Ast
''' <summary>
''' Represents the BinaryExpression node in the Simple language.
''' </summary>
Public Class BinaryExpression
    Inherits Expression

    ''' <summary>
    ''' The operator is held in a field, not as a child node, so visitors never reach it through
    ''' ChildNodes.
    ''' </summary>
    Private _operatorType As OperatorType

    ''' <summary>
    ''' Represents the ID used to identify the context of the LeftExpression property.
    ''' </summary>
    Public Const LeftExpressionContextID As Byte = 5

    ''' <summary>
    ''' Represents the ID used to identify the context of the RightExpression property.
    ''' </summary>
    Public Const RightExpressionContextID As Byte = 6

    ''' <summary>
    ''' Represents the base ID used to identify the context of properties and methods for the BinaryExpression.
    ''' </summary>
    ''' <remarks>Derived classes must use this ID as a base part of their total ID.</remarks>
    Protected Const BinaryExpressionContextIDBase As Byte = 7

    ''' <summary>
    ''' Initializes a new instance of the BinaryExpression nodeclass.
    ''' </summary>
    Sub New(ByVal operatorType As OperatorType, ByVal leftExpression As Expression, ByVal rightExpression As Expression, _
            ByVal textRange As TextRange)
        ' textRange must not be Nothing, because its StartOffset is read directly below.
        MyBase.New(textRange)
        _operatorType = operatorType
        ' The left and right operands go under context IDs 5 and 6. Either may be Nothing, and the
        ' getters then return Nothing.
        Me.LeftExpression = leftExpression
        Me.RightExpression = rightExpression
        Me.StartOffset = textRange.StartOffset
    End Sub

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
        MyBase.New(textRange)
    End Sub

    ''' <summary>
    ''' Accepts the specified visitor and performs relevant callbacks on it.
    ''' </summary>
    ''' <param name="visitor">An <see cref="AstVisitor"/> instance to accept.</param>
    ''' <remarks>This method is not useful for application use.  It is used internally by the parser/visitor framework.</remarks>
    Protected Overrides Sub AcceptCore(ByVal visitor As AstVisitor)
        ' Both operands are children, so returning False here skips the entire operand subtree.
        If visitor.OnVisiting(Me) Then
            If ChildNodeCount > 0 Then AcceptChildren(visitor, ChildNodes)
        End If

        visitor.OnVisited(Me)
    End Sub

    Public Overrides ReadOnly Property ImageIndex() As Integer
        Get
            ' This is an index into the combo box image list, overriding the AstNode default.
            Return 20
        End Get
    End Property

    ''' <summary>
    ''' Gets a <see cref="SimpleNodeType"/> value that specifies the type of this node.
    ''' </summary>
    ''' <value>See the <see cref="SimpleNodeType"/> enumeration for more details.</value>
    Public Overrides ReadOnly Property NodeType() As SimpleNodeType
        Get
            Return Ast.SimpleNodeType.BinaryExpression
        End Get
    End Property

    ''' <summary>
    ''' Gets or sets the LeftExpression for this node.
    ''' </summary>
    Public Property LeftExpression() As Expression
        Get
            Dim value As IAstNode = GetChildNode(BinaryExpression.LeftExpressionContextID)
            ' Returns Nothing when the slot is empty, or when it holds a node that is not an
            ' Expression.
            If TypeOf value Is Expression Then Return CType(value, Expression)

            Return Nothing
        End Get
        Set(ByVal value As Expression)
            ChildNodes.Replace(value, BinaryExpression.LeftExpressionContextID)
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the RightExpression for this node.
    ''' </summary>
    Public Property RightExpression() As Expression
        Get
            Dim value As IAstNode = GetChildNode(BinaryExpression.RightExpressionContextID)
            If TypeOf value Is Expression Then Return CType(value, Expression)

            Return Nothing
        End Get
        Set(ByVal value As Expression)
            ChildNodes.Replace(value, BinaryExpression.RightExpressionContextID)
        End Set
    End Property

    ''' <summary>
    ''' Changing this after construction changes DisplayText, but not the children or the text
    ''' range.
    ''' </summary>
    Public Property OperatorType() As OperatorType
        Get
            Return _operatorType
        End Get
        Set(ByVal value As OperatorType)
            _operatorType = value
        End Set
    End Property

    Public Overrides ReadOnly Property DisplayText() As String
        Get
            ' The label uses the operator's ToString text, so renaming an OperatorType member
            ' changes what the member list shows.
            Return "Binary Expression " + Me.OperatorType.ToString
        End Get
    End Property

End Class
End Namespace
