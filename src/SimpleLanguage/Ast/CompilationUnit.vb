Imports ActiproSoftware.SyntaxEditor

Namespace SimpleLanguage.Ast
''' <summary>
''' Represents the top level CompilationUnit node in the Simple language.
''' </summary>
Public Class CompilationUnit
    Inherits AstNode
    Implements ICompilationUnit, ISemanticParseData

    Private _hasLanguageTransitions As Boolean
    Private _sourceKey As String
    ''' <summary>
    ''' Created lazily by SyntaxErrors, and stays Nothing until first read. HasErrors allows for
    ''' that.
    ''' </summary>
    Private _syntaxErrors As ArrayList

    ''' <summary>
    ''' Represents the ID used to identify the context of the Function list.
    ''' </summary>
    Public Const FunctionContextID As Byte = 5

    ''' <summary>
    ''' Represents the base ID used to identify the context of properties and methods for the CompilationUnit.
    ''' </summary>
    ''' <remarks>Derived classes must use this ID as a base part of their total ID.</remarks>
    Protected Const CompilationUnitContextIDBase As Byte = 6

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
            ' The functions are the children under context ID 5. Returning False from OnVisiting
            ' skips the whole file.
            If ChildNodeCount > 0 Then AcceptChildren(visitor, ChildNodes)
        End If

        visitor.OnVisited(Me)
    End Sub

    ''' <summary>
    ''' Gets a <see cref="SimpleNodeType"/> value that specifies the type of this node.
    ''' </summary>
    ''' <value>See the <see cref="SimpleNodeType"/> enumeration for more details.</value>
    Public Overrides ReadOnly Property NodeType() As SimpleNodeType
        Get
            Return Ast.SimpleNodeType.CompilationUnit
        End Get
    End Property

    ''' <summary>
    ''' Gets the list of the function nodes.
    ''' </summary>
    Public ReadOnly Property Functions() As IAstNodeList
        Get
            ' A new wrapper is created on every call, over the children with context ID 5.
            Return New AstNodeListWrapper(Me, CompilationUnit.FunctionContextID)
        End Get
    End Property

#Region "IParseData"

    ' Gets whether the child nodes of the specified node should be visited for outlining
    Private Function ShouldVisitChildNodesForOutlining(ByVal node As ActiproSoftware.SyntaxEditor.IAstNode) As Boolean Implements ICompilationUnit.ShouldVisitChildNodesForOutlining
        ' Returning True for every node lets outlining walk below the root to the
        ' FunctionDeclaration nodes, which implement ICollapsibleNode.
        Return True
    End Function

    ' Updates the outlining parser based on information in the implementer
    Private Sub UpdateOutliningParser(ByVal outliningParser As ActiproSoftware.SyntaxEditor.CollapsibleNodeOutliningParser) Implements ICompilationUnit.UpdateOutliningParser
    End Sub

    Public ReadOnly Property HasErrors() As Boolean Implements ICompilationUnit.HasErrors, ISemanticParseData.HasErrors
        Get
            ' Nothing and an empty list both mean no errors. Checking the field directly avoids
            ' creating the list just to ask.
            Return (Not _syntaxErrors Is Nothing) AndAlso _syntaxErrors.Count > 0
        End Get
    End Property

    ' Gets a value indicating whether the compilation unit represented by the implementer
    ' contains language transitions
    Public Property HasLanguageTransitions() As Boolean Implements ICompilationUnit.HasLanguageTransitions
        Get
            ' Only stored here. Nothing in this class sets it.
            Return _hasLanguageTransitions
        End Get
        Set(ByVal value As Boolean)
            _hasLanguageTransitions = value
        End Set
    End Property

    ''' <summary>
    ''' Gets whether this node represents a root of Simple language
    ''' </summary>
    ''' <value>True if this node represents a root; otherwise, false.</value>
    Public Overrides ReadOnly Property IsLanguageRoot() As Boolean
        Get
            ' Marks this node as the root of a Simple language tree.
            Return True
        End Get
    End Property

    ' Gets the iSourceKey value the implementer was constructed with
    Public Property SourceKey() As String Implements ICompilationUnit.SourceKey, ISemanticParseData.SourceKey
        Get
            ' One field serves both interfaces, so the two SourceKey views can never disagree.
            Return _sourceKey
        End Get
        Set(ByVal value As String)
            _sourceKey = value
        End Set
    End Property

    Public ReadOnly Property SyntaxErrors() As IList Implements ICompilationUnit.SyntaxErrors, ISemanticParseData.SyntaxErrors
        Get
            ' Never returns Nothing; callers add errors straight to the returned list, and
            ' HasErrors then reports them.
            If _syntaxErrors Is Nothing Then _syntaxErrors = New ArrayList
            Return _syntaxErrors
        End Get
    End Property

#End Region

End Class
End Namespace
