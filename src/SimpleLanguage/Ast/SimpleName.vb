Imports ActiproSoftware.SyntaxEditor
Imports PSP.SimpleLanguage.Ast

Namespace SimpleLanguage.Ast
''' <summary>
''' Represents a SimpleName expression in the Simple language.
''' </summary>
Public Class SimpleName
    Inherits Expression

    ''' <summary>
    ''' The name is held as a plain string, not as an Identifier child, so visitors never reach it
    ''' as a node.
    ''' </summary>
    Private _name As String

    ''' <summary>
    ''' Represents the base ID used to identify the context of properties and methods for the SimpleName.
    ''' </summary>
    ''' <remarks>Derived classes must use this ID as a base part of their total ID.</remarks>
    Protected Const SimpleNameContextIDBase As Byte = 5

    ''' <summary>
    ''' Initializes a new instance of the class.
    ''' </summary>
    Public Sub New(ByVal name As String, ByVal textRange As TextRange)
        MyBase.New(textRange)
        ' This goes through the Name property, so any later logic in the setter also applies here.
        Me.Name = name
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
            ' No child slots are defined here, so visitors normally see only the
            ' OnVisiting/OnVisited pair.
            If ChildNodeCount > 0 Then AcceptChildren(visitor, ChildNodes)
        End If

        visitor.OnVisited(Me)
    End Sub

    Public Overrides ReadOnly Property NodeType() As SimpleNodeType
        Get
            Return Ast.SimpleNodeType.SimpleName
        End Get
    End Property

    Public Property Name() As String
        Get
            Return _name
        End Get
        Set(ByVal value As String)
            _name = value
        End Set
    End Property

    Public Overrides ReadOnly Property DisplayText() As String
        Get
            ' A name that is Nothing gives "Simple Name ". Example: "total" gives "Simple Name
            ' total".
            Return "Simple Name " + Me.Name
        End Get
    End Property
End Class
End Namespace
