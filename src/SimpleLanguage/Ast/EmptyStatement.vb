Imports ActiproSoftware.SyntaxEditor
Imports PSP.SimpleLanguage.Ast

Namespace SimpleLanguage.Ast
''' <summary>
''' Represents the EmptyStatement node in the Simple language.
''' </summary>
Public Class EmptyStatement
    Inherits Statement

    ''' <summary>
    ''' Represents the base ID used to identify the context of properties and methods for the EmptyStatement.
    ''' </summary>
    ''' <remarks>Derived classes must use this ID as a base part of their total ID.</remarks>
    Protected Const EmptyStatementContextIDBase As Byte = 5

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
        ' This node carries only its text range; no child properties are defined.
        MyBase.New(textRange)
    End Sub

    ''' <summary>
    ''' Accepts the specified visitor and performs relevant callbacks on it.
    ''' </summary>
    ''' <param name="visitor">An <see cref="AstVisitor"/> instance to accept.</param>
    ''' <remarks>This method is not useful for application use.  It is used internally by the parser/visitor framework.</remarks>
    Protected Overrides Sub AcceptCore(ByVal visitor As AstVisitor)
        If visitor.OnVisiting(Me) Then
            ' Children exist only if they were added through ChildNodes directly. Otherwise
            ' visitors see just the OnVisiting/OnVisited pair.
            If ChildNodeCount > 0 Then AcceptChildren(visitor, ChildNodes)
        End If

        visitor.OnVisited(Me)
    End Sub

    Public Overrides ReadOnly Property NodeType() As SimpleNodeType
        Get
            Return Ast.SimpleNodeType.EmptyStatement
        End Get
    End Property

End Class
End Namespace
