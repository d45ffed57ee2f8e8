''' <summary>
''' Insert ETL statement; isAll chooses FullInsert over Insert, and the full options and
''' declarations are stored after the base call.
''' </summary>
Friend Class InsertAllStm
	Inherits EtlBaseStatement

	Public Sub New(table As TableName, options As EtlOptionsClause, declares As DeclareList, source As Source, isAll As Boolean)
		MyBase.New(If(isAll, EtlType.FullInsert, EtlType.Insert), table, options.PartitionClause, source)
		Me.EtlOptions = options
		Me.DeclareList = declares
	End Sub

End Class
