Imports ActiproSoftware.SyntaxEditor
Imports PSP.SimpleLanguage.Ast

Namespace SimpleLanguage.Ast
''' <summary>
''' Represents the Identifier in the Simple language.
''' </summary>
Public Class Identifier
    Inherits AstNode

    ''' <summary>
    ''' The text is held as a plain string, not as a child node.
    ''' </summary>
    Private _text As String

    ''' <summary>
    ''' Represents the base ID used to identify the context of properties and methods for the Identifier.
    ''' </summary>
    ''' <remarks>Derived classes must use this ID as a base part of their total ID.</remarks>
    Protected Const IdentifierContextIDBase As Byte = 5

    ''' <summary>
    ''' Initializes a new instance of the identiferclass.
    ''' </summary>
    Public Sub New(ByVal text As String, ByVal textRange As TextRange)
        MyBase.New(textRange)
        ' The parameterless constructor and the TextRange-only constructor leave the text as
        ' Nothing.
        _text = text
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
            ' Returning False skips any children, though no child slots are defined here.
            If ChildNodeCount > 0 Then AcceptChildren(visitor, ChildNodes)
        End If

        visitor.OnVisited(Me)
    End Sub

    Public Overrides ReadOnly Property NodeType() As SimpleNodeType
        Get
            Return Ast.SimpleNodeType.Identifier
        End Get
    End Property

    Public Property Text() As String
        Get
            Return _text
        End Get
        Set(ByVal value As String)
            _text = value
        End Set
    End Property

    Public Overrides ReadOnly Property DisplayText() As String
        Get
            ' Text that is Nothing gives "Identifier ", since + with a Nothing string yields the
            ' other operand. Example: "count" gives "Identifier count".
            Return "Identifier " + _text
        End Get
    End Property

End Class
End Namespace
