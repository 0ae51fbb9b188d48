Imports ActiproSoftware.SyntaxEditor
Imports PSP.SimpleLanguage.Ast

Namespace SimpleLanguage.Ast
''' <summary>
''' Represents a Number expression in the Simple language.
''' </summary>
Public Class NumberExpression
    Inherits Expression

    ''' <summary>
    ''' Stored as a 32-bit signed value. The other constructors leave it at 0.
    ''' </summary>
    Private _number As Integer

    ''' <summary>
    ''' Represents the base ID used to identify the context of properties and methods for the NumberExpression.
    ''' </summary>
    ''' <remarks>Derived classes must use this ID as a base part of their total ID.</remarks>
    Protected Const NumberExpressionContextIDBase As Byte = 5

    ''' <summary>
    ''' Initializes a new instance of the class.
    ''' </summary>
    Public Sub New(ByVal number As Integer, ByVal textRange As TextRange)
        MyBase.New(textRange)
        ' The value is held in a field, not as a child node.
        _number = number

    End Sub

    ''' <summary>
    ''' Initializes a new instance of the class.
    ''' </summary>
    Public Sub New()
        ' Empty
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
            ' No child slots are defined for a number, so visitors normally see only the
            ' OnVisiting/OnVisited pair.
            If ChildNodeCount > 0 Then AcceptChildren(visitor, ChildNodes)
        End If

        visitor.OnVisited(Me)
    End Sub

    Public Overrides ReadOnly Property NodeType() As SimpleNodeType
        Get
            Return Ast.SimpleNodeType.NumberExpression
        End Get
    End Property

    Public Property Number() As Integer
        Get
            Return _number
        End Get
        Set(ByVal value As Integer)
            _number = value
        End Set
    End Property

    Public Overrides ReadOnly Property DisplayText() As String
        Get
            ' Example: 42 gives "Number 42". After the parameterless constructor the label is
            ' "Number 0".
            Return "Number " + Me.Number.ToString
        End Get
    End Property
End Class
End Namespace
