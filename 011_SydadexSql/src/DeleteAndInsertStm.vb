''' <summary>
''' Delete-and-insert ETL statement; the base gets only the partition clause, then the full options
''' and declarations are stored.
''' </summary>
Friend Class DeleteAndInsertStm
	Inherits EtlBaseStatement

	Public Sub New(table As TableName, options As EtlOptionsClause, declares As DeclareList, source As Source)
		MyBase.New(EtlType.DeleteInsert, table, options.PartitionClause, source)
		Me.EtlOptions = options
		Me.DeclareList = declares
	End Sub

End Class
