''' <summary>
''' Two logical connectives, AND as 0 (the default) and OR as 1, both bracketed because they are VB
''' keywords.
''' </summary>
Public Enum TiposUnionFiltros
	[AND]
	[OR]
End Enum
