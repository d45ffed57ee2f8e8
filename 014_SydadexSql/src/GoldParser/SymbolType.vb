' Grammar symbol kinds with explicit values 0 to 5, then Error at 7, so 6 matches no member.
Namespace GoldParser

	Friend Enum SymbolType
		NonTerminal = 0
		Terminal = 1
		Whitespace = 2
		[End] = 3
		CommentStart = 4
		CommentEnd = 5
		[Error] = 7

	End Enum
End Namespace
