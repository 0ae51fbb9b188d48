Imports ActiproSoftware.SyntaxEditor
Imports PSP.SimpleLanguage.Ast

Namespace SimpleLanguage.Ast
''' <summary>
''' Represents the AssignementStatement node in the Simple language.
''' </summary>
Public Class AssignmentStatement
    Inherits Statement
    ''' <summary>
    ''' Represents the ID used to identify the context of the VariableName property.
    ''' </summary>
    Public Const VariableNameContextID As Byte = 5

    ''' <summary>
    ''' Represents the ID used to identify the context of the Expression property.
    ''' </summary>
    Public Const ExpressionContextID As Byte = 6

    ''' <summary>
    ''' Represents the base ID used to identify the context of properties and methods for the AssignmentStatement.
    ''' </summary>
    ''' <remarks>Derived classes must use this ID as a base part of their total ID.</remarks>
    Protected Const AssignmentStatementContextIDBase As Byte = 7

    ''' <summary>
    ''' Initializes a new instance of the AssignmentStatement nodeclass.
    ''' </summary>
    Sub New(ByVal variableName As Identifier, ByVal expression As Expression, ByVal textRange As TextRange)
        ' The text range goes to the base first; the two setters then store the children under
        ' context IDs 5 and 6, where the getters read them back.
        MyBase.New(textRange)
        Me.VariableName = variableName
        Me.Expression = expression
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
        ' Returning False from OnVisiting skips the name and expression children, but OnVisited
        ' below still runs.
        If visitor.OnVisiting(Me) Then
            If ChildNodeCount > 0 Then AcceptChildren(visitor, ChildNodes)
        End If

        ' This runs whether or not the children were visited, so every OnVisiting call is paired
        ' with an OnVisited call.
        visitor.OnVisited(Me)
    End Sub

    ''' <summary>
    ''' Gets a <see cref="SimpleNodeType"/> value that specifies the type of this node.
    ''' </summary>
    ''' <value>See the <see cref="SimpleNodeType"/> enumeration for more details.</value>
    Public Overrides ReadOnly Property NodeType() As SimpleNodeType
        Get
            Return Ast.SimpleNodeType.AssignmentStatement
        End Get
    End Property

    ''' <summary>
    ''' Gets or sets the VaraibleName of the node.
    ''' </summary>
    Public Property VariableName() As Identifier
        Get
            ' Returns Nothing when no child has context ID 5, or when the child there is not an
            ' Identifier.
            Dim value As IAstNode = GetChildNode(AssignmentStatement.VariableNameContextID)
            If TypeOf value Is Identifier Then Return CType(value, Identifier)

            Return Nothing
        End Get
        Set(ByVal value As Identifier)
            ' The getter reads from this same context ID, so the two must change together.
            ChildNodes.Replace(value, AssignmentStatement.VariableNameContextID)
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the Expression for this node.
    ''' </summary>
    Public Property Expression() As Expression
        Get
            Dim value As IAstNode = GetChildNode(AssignmentStatement.ExpressionContextID)
            If TypeOf value Is Expression Then Return CType(value, Expression)

            Return Nothing
        End Get
        Set(ByVal value As Expression)
            ChildNodes.Replace(value, AssignmentStatement.ExpressionContextID)
        End Set
    End Property

    Public Overrides ReadOnly Property DisplayText() As String
        Get
            ' When VariableName is not set, only "Assignment" is returned. Example: a
            ' variable "x" gives "Assignment of x".
            If Me.VariableName Is Nothing Then Return "Assignment"
            Return "Assignment of " + Me.VariableName.Text
        End Get
    End Property

End Class
End Namespace
