Imports System.Text
Imports ActiproSoftware.SyntaxEditor
Imports PSP.SimpleLanguage.Ast

Namespace SimpleLanguage.Ast
''' <summary>
''' A function with a name, parameters and a block. It is also an outlining node whose fold range is
''' BlockStartOffset to BlockEndOffset, set separately from its text range.
''' </summary>
Public Class FunctionDeclaration
    Inherits AstNode
    Implements ICollapsibleNode

    ''' <summary>
    ''' -1 means "not set". Both offsets stay -1 until something assigns them.
    ''' </summary>
    Private _blockEndOffset As Integer = -1
    Private _blockStartOffset As Integer = -1

    ''' <summary>
    ''' Represents the ID used to identify the context of the BlockStatement property.
    ''' </summary>
    Public Const BlockStatementContextID As Byte = 5

    ''' <summary>
    ''' Represents the ID used to identify the context of the Name property.
    ''' </summary>
    Public Const NameContextID As Byte = 6

    ''' <summary>
    ''' Represents the ID used to identify the context of the Parameters list.
    ''' </summary>
    Public Const ParameterContextID As Byte = 7

    ''' <summary>
    ''' Represents the base ID used to identify the context of properties and methods for the FunctionDeclaration.
    ''' </summary>
    ''' <remarks>Derived classes must use this ID as a base part of their total ID.</remarks>
    Protected Const FunctionDeclarationContextIDBase As Byte = 8

    Public Sub New()
        ' Empty
    End Sub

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
            ' The block, the name and the parameters are all children, so returning False skips
            ' the whole function body.
            If ChildNodeCount > 0 Then AcceptChildren(visitor, ChildNodes)
        End If

        visitor.OnVisited(Me)
    End Sub

    Public Overrides ReadOnly Property ImageIndex() As Integer
        Get
            ' This is an index into the combo box image list, overriding the AstNode default.
            Return 15
        End Get
    End Property

    Public Overrides ReadOnly Property NodeType() As SimpleNodeType
        Get
            Return Ast.SimpleNodeType.FunctionDeclaration
        End Get
    End Property

    Public Property BlockStatement() As BlockStatement
        Get
            Dim value As IAstNode = GetChildNode(FunctionDeclaration.BlockStatementContextID)
            If TypeOf value Is BlockStatement Then Return CType(value, BlockStatement)

            Return Nothing
        End Get
        Set(ByVal value As BlockStatement)
            ChildNodes.Replace(value, FunctionDeclaration.BlockStatementContextID)
        End Set
    End Property

    Public Property Name() As Identifier
        Get
            Dim value As IAstNode = GetChildNode(FunctionDeclaration.NameContextID)
            If TypeOf value Is Identifier Then Return CType(value, Identifier)

            Return Nothing
        End Get
        Set(ByVal value As Identifier)
            ChildNodes.Replace(value, FunctionDeclaration.NameContextID)
        End Set
    End Property

    Public ReadOnly Property Parameters() As IAstNodeList
        Get
            Return New AstNodeListWrapper(Me, FunctionDeclaration.ParameterContextID)
        End Get
    End Property

#Region "ICollapsibleNode"

    ''' <summary>
    ''' Returns -1 while the end of the block is not known.
    ''' </summary>
    Private ReadOnly Property ICollapsibleNodeEndOffset() As Integer Implements ICollapsibleNode.EndOffset
        Get
            Return _blockEndOffset
        End Get
    End Property

    Private ReadOnly Property ICollapsibleNodeIsCollapsible() As Boolean Implements ICollapsibleNode.IsCollapsible
        Get
            ' With start 10 and end 40 the node is collapsible; with start 10 and end -1 it still
            ' is. With start 40 and end 10, or with start -1, it is not. AndAlso binds tighter
            ' than OrElse here.
            Return Not (_blockStartOffset = -1 OrElse _blockStartOffset >= _blockEndOffset AndAlso _blockEndOffset <> -1)
        End Get
    End Property

    Private ReadOnly Property ICollapsibleNodeStartOffset() As Integer Implements ICollapsibleNode.StartOffset
        Get
            Return _blockStartOffset
        End Get
    End Property

#End Region

#Region "IOutliningNodeParseData"

    Private ReadOnly Property IOutliningNodeParseDataIndicatorVisible() As Boolean Implements IOutliningNodeParseData.IndicatorVisible
        Get
            ' The outlining indicator always shows, even when IsCollapsible is False.
            Return True
        End Get
    End Property

    Private ReadOnly Property IOutliningNodeParseDataIsLanguageTransition() As Boolean Implements IOutliningNodeParseData.IsLanguageTransition
        Get
            ' A function never starts a language transition.
            Return False
        End Get
    End Property

#End Region

    Public Overrides ReadOnly Property Key() As String
        Get
            Return MyBase.Key
        End Get
    End Property

    Public Property BlockEndOffset() As Integer
        Get
            Return _blockEndOffset
        End Get
        Set(ByVal value As Integer)
            _blockEndOffset = value
        End Set
    End Property

    Public Property BlockStartOffset() As Integer
        Get
            Return _blockStartOffset
        End Get
        Set(ByVal value As Integer)
            _blockStartOffset = value
        End Set
    End Property

    Public Overrides ReadOnly Property DisplayText() As String
        Get
            Dim sb As New StringBuilder
            sb.Append("Function ")
            ' A missing Name leaves the name out.
            If Me.Name IsNot Nothing Then sb.Append(Me.Name.Text)
            sb.Append("(")

            Dim parameterList As IAstNodeList = Me.Parameters

            For i As Integer = 0 To parameterList.Count - 1
                If i > 0 Then sb.Append(", ")
                ' Every parameter must be an Identifier, or CType throws InvalidCastException.
                ' Example: name "f" with parameters "a" and "b" gives "Function f(a, b)"; no
                ' parameters give "Function f()".
                sb.Append(CType(parameterList(i), Identifier).Text)
            Next

            sb.Append(")")
            Return sb.ToString
        End Get
    End Property

    Public Overrides ReadOnly Property NavigationOffset() As Integer
        Get
            Dim nameNode As Identifier = Me.Name
            ' Navigation jumps to the function's name rather than the start of the declaration. It
            ' falls back to the base offset when there is no name, or when the name has no start
            ' offset.
            If Not nameNode Is Nothing AndAlso nameNode.HasStartOffset Then Return nameNode.NavigationOffset

            Return MyBase.NavigationOffset
        End Get
    End Property

End Class
End Namespace
