' Presents the logs table configured for the project as a view with a fixed set of eleven columns.
' The public RenreVo reads the mapping from the engine context and rejects it when it is missing.
' It then hands the mapping to the shared RenreVo, which builds the SELECT. Column and Table
' either bracket the mapped names or put NULL in place of unmapped columns.
Imports Sydadex.Sql

<Name("Crono$logs2")>
Public Class LogsCronoView2
	Implements ICronoView
	Implements MetadataCronoView

	Public Const ViewName As String = "crono.logs2"
	Public Shared ReadOnly Identifier As IIdentifier = ViewName.ToIdentifier

	Public Const IdColumnName As String = "id"
	Public Const ParentIdColumnName As String = "parent_id"
	Public Const RootIdColumnName As String = "root_id"
	Public Const StartDateColumnName As String = "start_date"
	Public Const EndDateColumnName As String = "end_date"
	Public Const DurationMinutesColumnName As String = "duration_minutes"
	Public Const DescriptionColumnName As String = "description"
	Public Const RowsCountColumnName As String = "rows_count"
	Public Const MessageErrorColumnName As String = "message_error"
	Public Const UserColumnName As String = "user"
	Public Const SpidColumnName As String = "spid"

	Public ReadOnly Property ColumnNames As IEnumerable(Of String) Implements ICronoView.ColumnNames
		Get
			' Renders the query from a mapping that sets only TableName, so every column becomes
			' NULL. Parsing that query still yields the aliases, and no configured table is
			' needed.
			Dim x = ExtensionesDeObject_Sql.Cast(Of IQueryStatement)(RenreVo(New LogsTableMappings With {.TableName = "xxx"}).ToQueryStatement(Nothing)).Columns
			Return x.Select(Function(c) c.Alias).ToList
		End Get
	End Property

	Public Function RenreVo(request As TranspileContext) As String Implements ICronoView.RenreVo
		Dim eCtx As EngineContext = CType(request.EngineContext, EngineContext)
		Dim setup = eCtx?.SpecialTables?.LogsTable

		' A missing engine context, logs mapping or table name all lead to this CronoException.
		If setup Is Nothing OrElse String.IsNullOrEmpty(setup.TableName) Then
			Throw New CronoException(String.Format(Language.Literals.ParameterBetweenQuotesHasNotBeenConfiguredInTheProjectProperties, Language.Literals.LogsTable))
		End If

		Return RenreVo(setup)
	End Function

	Private Shared Function RenreVo(t As LogsTableMappings) As String

		' The duration is computed only when both date columns are mapped. Dividing by 60.0 keeps
		' the fraction. For example, 90 seconds gives 1.5, which is rounded to three decimals.
		Dim durationMinutes = If(String.IsNullOrEmpty(t.StartDateColumn) OrElse String.IsNullOrEmpty(t.EndDateColumn),
			"NULL",
			String.Format("round(datediff(second,{0},{1})/60.0,3)", Column(t.StartDateColumn), Column(t.EndDateColumn)).NoTranslate)

		' The alias user is bracketed, while the other aliases are plain.
		Return String.Format("
SELECT
    {0} AS id,
    {1} AS parent_id,
    {2} AS root_id,
    {3} AS start_date,
    {4} AS end_date,
    {5} AS duration_minutes,
    {6} AS description,
    {7} AS rows_count,
    {8} AS message_error,
    {9} AS [user],
    {10} AS spid
FROM {11}", Column(t.IdColumn),
		Column(t.ParentIdColumn),
		Column(t.RootIdColumn),
		Column(t.StartDateColumn),
		Column(t.EndDateColumn),
		durationMinutes,
		Column(t.DescriptionColumn),
		Column(t.RowsCountColumn),
		Column(t.MessageErrorColumn),
		Column(t.UserColumn),
		Column(t.SpidColumn),
		Table(t.SchemaName, t.TableName)).NoTranslate

	End Function

	''' <summary>
	''' A null or empty mapping gives the literal NULL, so any column except the table name may be
	''' left unmapped.
	''' </summary>
	Private Shared Function Column(columnName As String) As String
		If Not String.IsNullOrEmpty(columnName) Then
			Return columnName.EncorchetaSiToca
		Else
			Return "NULL"
		End If
	End Function

	''' <summary>
	''' The schema is optional. With it the result is schema.table, and without it just the table.
	''' </summary>
	Private Shared Function Table(schemaName As String, tableName As String) As String
		If Not String.IsNullOrEmpty(schemaName) Then
			Return String.Format("{0}.{1}", schemaName.EncorchetaSiToca, tableName.EncorchetaSiToca)
		Else
			Return tableName.EncorchetaSiToca
		End If
	End Function

End Class
