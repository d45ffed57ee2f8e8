''' <summary>
''' Four data providers with explicit values 0 to 3, and SqlServer is the zero default.
''' </summary>
Friend Enum ProviderType
	SqlServer = 0
	Oracle = 1
	Odbc = 2
	Crono = 3
End Enum
