' Gives the five parser table actions explicit values 1 to 5, so a zero default matches none of
' them.
Namespace GoldParser

	Friend Enum LalrAction

		Shift = 1
		Reduce = 2
		[Goto] = 3
		Accept = 4
		[Error] = 5

	End Enum

End Namespace
