' Engine action that loads a Parquet file into a database table, choosing an importer by the
' target data source's type. When Data is set, Invoke hands off to the data-driven path. Otherwise
' it resolves the target connection, the file location and its file store, wraps them in a
' FileEntry, and runs the importer with the configured CleanMode. The per-row constructor builds
' one action from a DataRow. ActualTableName and ActualFilename derive the defaults used in
' messages and by the importer.
Imports ValmeZo
Imports ValmeZo.Language
Imports Sydadex.Sql

<CategoryAttribute("Importación y exportación"), SDL("IMPORT PARQUET")>
Public Class ImportParquetAction
	Inherits EngineAction
	Implements IHasDataProperty

	Public Property TargetConnectionName As String
	Public Property SchemaName As String
	Public Property TableName As String
	Public Property SourceLocation As String

	Public Overloads Property Data As IQueryStatement Implements IHasDataProperty.Data
	Public Property ParallelExecution As Boolean = False Implements IHasDataProperty.ParallelExecution
	Public Property MaxDegreeOfParallelism As Integer = 10 Implements IHasDataProperty.MaxDegreeOfParallelism
	Public Property CleanMode As CleanTableMode = CleanTableMode.Truncate

	Sub New()
	End Sub

	''' <summary>
	''' Each setting is read from the row's column of the same name, with the parent's value passed
	''' as the fallback, so a row overrides only the settings it lists.
	''' </summary>
	Sub New(parent As ImportParquetAction, row As DataRow)
		Me.TargetConnectionName = row.GetValueIfExistsColumn("TargetConnectionName", parent.TargetConnectionName)
		Me.SchemaName = row.GetValueIfExistsColumn("SchemaName", parent.SchemaName)
		Me.SourceLocation = row.GetValueIfExistsColumn("SourceLocation", parent.SourceLocation)
		Me.TableName = row.GetValueIfExistsColumn("TableName", parent.TableName)
		Me.CleanMode = row.GetValueIfExistsColumn("CleanMode", parent.CleanMode)
		Me.ParallelExecution = row.GetValueIfExistsColumn("ParallelExecution", parent.ParallelExecution)
		Me.MaxDegreeOfParallelism = row.GetValueIfExistsColumn("MaxDegreeOfParallelism", parent.MaxDegreeOfParallelism)
	End Sub

	Public Overrides Sub Invoke(engine As EngineContext)
		If Data IsNot Nothing Then
			Me.ExecuteDataActions(engine)
			Exit Sub
		End If
		' SourceLocation is required only on the single-file path, after the Data case has already
		' returned.
		If SourceLocation.IsNullOrEmpty Then Throw New NullReferenceException(String.Format(Literals.ItIsNeededToSpecifyAValueForParameterBetweenQuotes, "SourceLocation"))

		Dim msjstart = New ContentLogMessage(String.Format(Literals.TheImportOfParameterBegins, ActualFilename))
		' The start message carries the action's serialized settings as JSON.
		msjstart.SetContent(Me.SydadexSerialize, MimeType.Json)
		engine.WriteMessage(msjstart)
		Dim targetds = engine.GetConnectionByNameOrDefault(Me.TargetConnectionName)
		Dim srcloc = Me.GetFileLocation(Me.SourceLocation, engine)
		Dim store = engine.GetFileStoreByLocationUrl(SourceLocation)
		Dim fe = New FileEntry(store, srcloc)
		CreateImporter(targetds.ActualDatasource(engine)).Import(fe, Me.CleanMode, 0, engine)
		engine.WriteText($"{Literals.ImportedTable}: {ActualTableName()}")
	End Sub

	Friend Function CreateImporter(ds As IDataSource) As ParquetImporter
		Dim table As Sql.IIdentifier = ActualTableName.ToIdentifier
		' Types are tested in order. A generic data source qualifies only when its provider type
		' is SQL Server, and anything else throws NotSupportedException naming the dialect.
		If TypeOf ds Is DataSourceRedshift Then
			Return New RedshiftParquetImporter(ds, table)
		ElseIf TypeOf ds Is DataSourcePostgreSql Then
			Return New PostgreSqlParquetImporter(ds, table)
		ElseIf TypeOf ds Is DataSourceSnowflake Then
			Return New SnowflakeParquetImporter(ds, table)
		ElseIf TypeOf ds Is DataSourceBigQuery Then
			Return New BigQueryParquetImporter(ds, table)
		ElseIf TypeOf ds Is DatasourceDuckDb Then
			Return New DuckDbParquetImporter(ds, table)
		ElseIf TypeOf ds Is DatasourceDatabricks Then
			Return New DatabricksParquetImporter(ds, table)
		ElseIf TypeOf ds Is Common.DatasourceSqlServer OrElse TypeOf ds Is DatasourceFabric Then
			Return New SqlServerParquetImporter(ds, table)
		ElseIf TypeOf ds Is Common.DatasourceGeneric AndAlso ds.Cast(Of DataSourceBase).DataProviderType = DataProviderType.SqlSERVER Then
			Return New SqlServerParquetImporter(ds, table)
		End If
		Throw New NotSupportedException(String.Format(Literals.ParameterIsNotSupportedInThisEngineParameterBetweenParentheses, "IMPORT PARQUET", ds.Dialect))
	End Function

	Public Overrides ReadOnly Property ShortDescription As String
		Get
			If Data Is Nothing Then
				Return $"IMPORT PARQUET: {ActualFilename()}".NoTranslate
			Else
				Return "IMPORT PARQUET"
			End If
		End Get
	End Property

	Private Function ActualFilename() As String
		' Falls back to the table name plus ".parquet", e.g. "orders.parquet".
		Return Me.SourceLocation.PathName.IfIsNull(String.Format("{0}.parquet", TableName).NoTranslate)
	End Function

	Private Function ActualTableName() As String
		' Without a TableName, the second-to-last dot segment of the file name is used, e.g.
		' "orders.parquet" gives "orders". A SchemaName of "dbo" then yields "dbo.orders", while
		' an empty schema is skipped.
		Dim actualName = Me.TableName.IfIsNull(Me.SourceLocation.PathName.EmptyIfNull.Split(".").Reverse.Skip(1).First)
		Return {Me.SchemaName.NullIfEmpty, actualName}.SkipNulls.Join(".")
	End Function

End Class
