' Bootstrap style variants, plus an interface that exposes one as an expression.
Imports Sydadex.Sql
Public Enum BootstrapType
	[Default] = 0
	Primary = 1
	Success = 2
	Info = 3
	Warning = 4
	Danger = 5
	Link = 6
	Muted = 7
End Enum

Public Interface IBootstrapType
	Property Type As IExpression(Of BootstrapType)
End Interface
