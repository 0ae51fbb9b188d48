' Lists the kinds of syntax-tree node in the simple language: statements, expressions,
' declarations, names and the compilation unit.
Namespace SimpleLanguage.Ast

	''' <summary>Provides an enumeration of possible node types.</summary>
	Public Enum SimpleNodeType
		AssignmentStatement
		BinaryExpression
		BlockStatement
		CompilationUnit
		EmptyStatement
		FunctionAccessExpression
		FunctionDeclaration
		Identifier
		NumberExpression
		ParenthesizedExpression
		ReturnStatement
		SimpleName
		VariableDeclarationStatement
	End Enum

End Namespace
