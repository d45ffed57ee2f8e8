''' <summary>
''' Emits a single DROP DATABASE statement with the database name rendered for the given config.
''' </summary>
Friend Class DropDatabaseStm
	Inherits SqlStm
	Sub New(name As DbName)
		MyBase.New(InstructionType.DropProcedure)
		Database = name
	End Sub
	Private ReadOnly Database As DbName

	Friend Overrides Function Code(config As Config) As SqlString
		Dim name = Me.Database.Code(config)
		Return $"DROP DATABASE {name}"
	End Function
End Class
