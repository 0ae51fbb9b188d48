Imports ActiproSoftware.SyntaxEditor
Imports PSP.SimpleLanguage.Ast

Namespace SimpleLanguage.Ast
''' <summary>
''' Base class for expression node.
''' </summary>
Public MustInherit Class Expression
    Inherits AstNode

    ''' <summary>
    ''' Represents the base ID used to identify the context of properties and methods for the expression.
    ''' </summary>
    ''' <remarks>Derived classes must use this ID as a base part of their total ID.</remarks>
    Protected Const ExpressionContextIDBase As Byte = 5

    ''' <summary>
    ''' Subclasses number their child slots from ExpressionContextIDBase (5), as BinaryExpression
    ''' does with 5 and 6.
    ''' </summary>
    Public Sub New()
        ' Empty
    End Sub

    Public Sub New(ByVal textRange As TextRange)
        MyBase.New(textRange)
    End Sub

End Class
End Namespace
