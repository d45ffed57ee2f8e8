' Holds one member, expr1, whose value is 0.
Namespace CronoViews

	Public Enum Functions

		expr1
	End Enum
End Namespace
