' Arithmetic and equality operators of the simple language, with None meaning no operator.
Namespace SimpleLanguage
	Public Enum OperatorType
		None
		Addition
		Subtraction
		Multiplication
		Division
		Equality
		Inequality
	End Enum
End Namespace
