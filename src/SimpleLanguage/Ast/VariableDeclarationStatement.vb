Imports ActiproSoftware.SyntaxEditor
Imports PSP.SimpleLanguage.Ast

Namespace SimpleLanguage.Ast
''' <summary>
''' Represents the VariableDeclarationStatement node in the Simple language.
''' </summary>
Public Class VariableDeclarationStatement
    Inherits Statement

    ''' <summary>
    ''' Represents the ID used to identify the context of the VariableName property.
    ''' </summary>
    Public Const VariableNameContextID As Byte = 5

    ''' <summary>
    ''' Represents the base ID used to identify the context of properties and methods for the VariableDeclarationStatement.
    ''' </summary>
    ''' <remarks>Derived classes must use this ID as a base part of their total ID.</remarks>
    Protected Const VariableDeclarationStatementContextIDBase As Byte = 6

    ''' <summary>
    ''' Initializes a new instance of the VariableDeclarationStatementclass.
    ''' </summary>
    Sub New(ByVal variableName As Identifier, ByVal textRange As TextRange)
        MyBase.New(textRange)
        ' The name goes under context ID 5, and the getter reads it back from there.
        Me.VariableName = variableName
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
        If visitor.OnVisiting(Me) Then
            ' The variable name is the only defined child. Returning False from OnVisiting skips
            ' it.
            If ChildNodeCount > 0 Then AcceptChildren(visitor, ChildNodes)
        End If

        visitor.OnVisited(Me)
    End Sub

    Public Overrides ReadOnly Property NodeType() As SimpleNodeType
        Get
            Return Ast.SimpleNodeType.VariableDeclarationStatement
        End Get
    End Property

    Public Property VariableName() As Identifier
        Get
            Dim value As IAstNode = GetChildNode(VariableDeclarationStatement.VariableNameContextID)
            ' Returns Nothing when no name was set, or when the child there is not an Identifier.
            If TypeOf value Is Identifier Then Return CType(value, Identifier)

            Return Nothing
        End Get
        Set(ByVal value As Identifier)
            ChildNodes.Replace(value, VariableDeclarationStatement.VariableNameContextID)
        End Set
    End Property

    Public Overrides ReadOnly Property DisplayText() As String
        Get
            ' When VariableName is not set, only "Variable Declaration" is returned. Example: "x"
            ' gives "Variable Declaration of x".
            If Me.VariableName Is Nothing Then Return "Variable Declaration"
            Return "Variable Declaration of " + Me.VariableName.Text
        End Get
    End Property

End Class
End Namespace
