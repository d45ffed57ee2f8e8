Namespace GoldParser

	Friend Enum SymbolType

		NonTerminal
        ''' <summary>
        ''' No se mapea con los programas Builder (GOLD parser Builder, CGT compiler...), solo lo tenemos nosotros 
        ''' </summary>
        Terminal
		Whitespace
		[End]
		CommentStart
		CommentEnd
		''' <summary>
		''' Fixed at 7; CommentEnd is 5, so no member has value 6.
		''' </summary>
		[Error] = 7

	End Enum

End Namespace
