''' <summary>
''' Insert Raw loads rows as they come and takes no key columns.
''' </summary>
Class InsertRawStm
	Inherits EtlBaseStatement

	'Insert Raw [into] <Dataset> 
	'	<TableOptionsClause>
	'	<PartitionDefinition>()
	'From <Source> Columns [as] <ColumnList> 

	Sub New(table As TableName, options As EtlOptionsClause, Source As Source)
		' options must not be Nothing, because its PartitionClause is read before anything else.
		' The same holds for every constructor in this file.
		MyBase.New(EtlType.InsertRaw, table, options.PartitionClause, Source)
		EtlOptions = options
		' Any key column fails with CSQL0208, which ErrorCodes names InsertWithKeys. The check
		' runs after EtlOptions is assigned.
		If KeyColumns.Any() Then
			Throw New CodedException("CSQL0208")
		End If
	End Sub

	'Insert Raw [into] <Dataset> 
	'	<TableOptionsClause>
	'	<PartitionDefinition>()
	'From <Source> Columns [as] <ColumnList> 

End Class

''' <summary>
''' One node class covers all four forms above. The EtlType passed in picks the form, and nothing
''' here checks it against the options.
''' </summary>
Class MergeEtlStm
	Inherits EtlBaseStatement

	'Insert into <Dataset> 
	'	<insert-options-clause>
	'	<PartitionDefinition>()
	'From <Source> As S; 

	'Update <Dataset> T 
	'	<update-options-clause>
	'	<PartitionDefinition>()
	'From <Source> As S; 

	'Insert if not exists into <Dataset> K
	'	<combine-options-clause>
	'	<PartitionDefinition>()
	'From <Source> As S; 

	'Insert overwrite into <Dataset> K
	'	<combine-options-clause>
	'	<PartitionDefinition>()
	'From <Source> As S; 

	Sub New(tipo As EtlType, table As TableName, options As EtlOptionsClause, Source As Source)
		MyBase.New(tipo, table, options.PartitionClause, Source)
		EtlOptions = options

	End Sub

	Sub New(tipo As EtlType, table As TableName, options As EtlOptionsClause, declares As DeclareList, Source As Source)
		Me.New(tipo, table, options, Source)
		DeclareList = declares
	End Sub

End Class

Class InsertIfNewStm
	Inherits EtlBaseStatement

	'Insert into <Dataset> 
	'	<insert-options-clause>
	'	<PartitionDefinition>()
	'From <Source> As S;

	Sub New(table As TableName, options As EtlOptionsClause, Source As Source)
		MyBase.New(EtlType.InsertIfNew, table, options.PartitionClause, Source)
		EtlOptions = options

	End Sub

End Class

Class InsertOverwriteStm
	Inherits EtlBaseStatement

	'Insert overwrite into <Dataset> 
	'	<insert-options-clause>
	'	<PartitionDefinition>()
	'From <Source> As S;

	Sub New(table As TableName, options As EtlOptionsClause, Source As Source)
		MyBase.New(EtlType.InsertOverwrite, table, options.PartitionClause, Source)
		EtlOptions = options
	End Sub

End Class

Class UpdateStm
	Inherits EtlBaseStatement

	'Update <Dataset> T 
	'	<update-options-clause>
	'	<PartitionDefinition>()
	'From <Source> As S;

	Sub New(table As TableName, options As EtlOptionsClause, Source As Source)
		MyBase.New(EtlType.Update, table, options.PartitionClause, Source)
		EtlOptions = options
	End Sub

	''' <summary>
	''' Lets another EtlType reuse the update shape. The caller picks the type.
	''' </summary>
	Sub New(etlType As EtlType, table As TableName, options As EtlOptionsClause, Source As Source)
		MyBase.New(etlType, table, options.PartitionClause, Source)
		EtlOptions = options
	End Sub

	Sub New(etlType As EtlType, table As TableName, options As EtlOptionsClause, declares As DeclareList, Source As Source)
		Me.New(etlType, table, options, Source)
		DeclareList = declares
	End Sub

End Class


Class TableNameList
	Inherits ScriptNodeList(Of TableName)

	Sub New(item As TableName)
		MyBase.New(item)
	End Sub

End Class
