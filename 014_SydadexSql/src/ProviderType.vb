''' <summary>
''' Four data provider kinds, SqlServer first at value 0.
''' </summary>
Friend Enum ProviderType
SqlServer
Oracle
Odbc
Crono
End Enum
