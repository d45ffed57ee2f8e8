''' <summary>
''' Supplies a config-dependent select statement, unique-constraint columns, and the materialization
''' table name.
''' </summary>
Friend Interface IConsultaMaterializada

	Function SentenciaMaterializada(config As Config) As SelectStm
	Function UniqueConstraintColumns(config As Config) As IEnumerable(Of String)
	ReadOnly Property MaterializationName As TableName
End Interface
