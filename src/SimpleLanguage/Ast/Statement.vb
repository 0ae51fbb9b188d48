Imports ActiproSoftware.SyntaxEditor
Namespace SimpleLanguage.Ast
''' <summary>
''' Base class for statement node.
''' </summary>
Public MustInherit Class Statement
    Inherits AstNode

    ''' <summary>
    ''' Represents the base ID used to identify the context of properties and methods for the statement.
    ''' </summary>
    ''' <remarks>Derived classes must use this ID as a base part of their total ID.</remarks>
    Protected Const StatementContextIDBase As Byte = 5

    ''' <summary>
    ''' Subclasses number their child slots from StatementContextIDBase (5), as AssignmentStatement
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
