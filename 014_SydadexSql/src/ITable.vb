''' <summary>
''' Describes a table source in the query model: a named, aliased table or a subquery, with key,
''' ordering and time-table columns, joins, a filter and its column list. Attributes tag how each
''' property is written out: the type is tagged TABLE in one-line mode, list properties are skipped
''' when empty, IsTimeTable and RowsCount when default, and Catalog, Diagram and Materialize are
''' marked NoSerialize. TableColumns is also tagged to leave the one-line layout.
''' </summary>
<SDL("TABLE", SerializationModes.InOneLine)>
Public Interface ITable
	Property TableAlias As String
	Property TableName As String
	Property Subquery As ICronoConsulta
	<DontSerializeEmpty()>
	Property PkColumns As IEnumerable(Of String)
	<DontSerializeDefaultValue>
	Property IsTimeTable As Boolean
	Property YearColumn As String
	Property QuarterColumn As String
	Property MonthColumn As String
	<DontSerializeEmpty()>
	Property OrderColumns As IEnumerable(Of String)

	Property DetailTableAlias As String
	<DontSerializeEmpty()>
	Property AdditionalTables As IEnumerable(Of String)
	Property SecurityJoin As IJoin
	<DontSerializeDefaultValue>
	Property RowsCount As Integer
	Property WhereClause As IExpression
	<DontSerializeEmpty()>
	<DontSerializeInOneLine()>
	Property TableColumns As IEnumerable(Of ITableColumn)

	<NoSerialize>
	Property Catalog As ICatalog
	<NoSerialize>
	Property Diagram As IDiagram
	<NoSerialize>
	Property Materialize As Boolean

End Interface
