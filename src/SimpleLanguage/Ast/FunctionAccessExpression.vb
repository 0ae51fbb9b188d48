Imports ActiproSoftware.SyntaxEditor
Imports PSP.SimpleLanguage.Ast

Namespace SimpleLanguage.Ast
''' <summary>
''' Represents the FunctionAccessExpression node in the Simple language.
''' </summary>
Public Class FunctionAccessExpression
    Inherits Expression

    ''' <summary>
    ''' Represents the ID used to identify the context of the FunctionName property.
    ''' </summary>
    Public Const FunctionNameContextID As Byte = 5

    ''' <summary>
    ''' Represents the ID used to identify the context of the Parameters list.
    ''' </summary>
    Public Const ParameterContextID As Byte = 6

    ''' <summary>
    ''' Represents the base ID used to identify the context of properties and methods for the FunctionAccessExpression.
    ''' </summary>
    ''' <remarks>Derived classes must use this ID as a base part of their total ID.</remarks>
    Protected Const FunctionAccessExpressionContextIDBase As Byte = 7

    ''' <summary>
    ''' Initializes a new instance of the FunctionAccessExpressionclass.
    ''' </summary>
    Public Sub New(ByVal functionName As Identifier)
        ' No text range is passed here, unlike the other constructors that take one.
        MyBase.New()
        Me.FunctionName = functionName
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
            ' The children are the name (context ID 5) and the arguments (context ID 6). Returning
            ' False skips all of them.
            If ChildNodeCount > 0 Then AcceptChildren(visitor, ChildNodes)
        End If

        visitor.OnVisited(Me)
    End Sub

    Public Overrides ReadOnly Property NodeType() As SimpleNodeType
        Get
            Return Ast.SimpleNodeType.FunctionAccessExpression
        End Get
    End Property

    Public Property FunctionName() As Identifier
        Get
            Dim value As IAstNode = GetChildNode(FunctionAccessExpression.FunctionNameContextID)
            ' Returns Nothing when no name was set, for example after the parameterless
            ' constructor.
            If TypeOf value Is Identifier Then Return CType(value, Identifier)

            Return Nothing
        End Get
        Set(ByVal value As Identifier)
            ChildNodes.Replace(value, FunctionAccessExpression.FunctionNameContextID)
        End Set
    End Property

    Public ReadOnly Property Parameters() As IAstNodeList
        Get
            ' A new wrapper is created on every call, over the children with context ID 6.
            Return New AstNodeListWrapper(Me, FunctionAccessExpression.ParameterContextID)
        End Get
    End Property

    Public Overrides ReadOnly Property DisplayText() As String
        Get
            ' Without a FunctionName only "Call to Function" is returned. Example: a name "max"
            ' gives "Call to Function max".
            If Me.FunctionName Is Nothing Then Return "Call to Function"
            Return "Call to Function " + Me.FunctionName.Text
        End Get
    End Property

End Class
End Namespace
