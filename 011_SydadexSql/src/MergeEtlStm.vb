'''<summary>Contiene la definicion de un objeto de MergeEtl </summary>
Friend Class MergeEtlStm
	Inherits EtlBaseStatement

	Public Sub New(ByVal tipo As EtlType, ByVal table As TableName, ByVal options As EtlOptionsClause, ByVal declares As DeclareList, ByVal source As Source)
		' The base builds default options around the partition; they are replaced here by the full
		' options passed in.
		MyBase.New(tipo, table, options.PartitionClause, source)
		Me.EtlOptions = options
		Me.DeclareList = declares
	End Sub

End Class
