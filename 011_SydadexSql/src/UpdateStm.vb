'''<summary>Contiene la definicion de un objeto de etl update</summary>
Friend Class UpdateStm

	Inherits EtlBaseStatement
	Public Sub New(etlType As EtlType, table As TableName, options As EtlOptionsClause, declares As DeclareList, source As Source)
		' The default options from the base are replaced by the full options passed in.
		MyBase.New(etlType, table, options.PartitionClause, source)
		Me.EtlOptions = options
		Me.DeclareList = declares
	End Sub

End Class
