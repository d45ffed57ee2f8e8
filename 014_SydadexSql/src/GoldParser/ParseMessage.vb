' Outcomes a parse step can report, from Empty at 0, then TokenRead, Reduction and Accept, to five
' error kinds.
Namespace GoldParser
	Public Enum ParseMessage
		[Empty]
		[TokenRead]
		[Reduction]
		[Accept]
		[NotLoadedError]
		[LexicalError]
		[SyntaxError]
		[CommentError]
		[InternalError]
	End Enum
End Namespace
