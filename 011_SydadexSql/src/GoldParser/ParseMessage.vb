' Lists nine parser outcomes with implicit values 0 to 8, with Empty as the zero default.
Namespace GoldParser

	Public Enum ParseMessage
		Empty
		TokenRead
		Reduction
		Accept
		NotLoadedError
		LexicalError
		SyntaxError
		CommentError
		InternalError
	End Enum

End Namespace
