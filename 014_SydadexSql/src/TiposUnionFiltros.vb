''' <summary>
''' Two logical connectors, AND at value 0 and OR at 1.
''' </summary>
Public Enum TiposUnionFiltros
	[AND]
	[OR]

End Enum
