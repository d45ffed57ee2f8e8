' Loads a Parquet file into Snowflake through the user stage. StageFile PUTs a local copy into a
' new folder under @~ and returns that folder. CopySql loads everything in the folder with COPY
' INTO, and RemoveStagedFile clears the folder with REMOVE.
Imports Sydadex
Imports ValmeZo
Imports Sydadex.Sql

Public Class SnowflakeParquetImporter
	Inherits CopyStatementParquetImporter

	Sub New(ds As IDataSource, targetTable As IIdentifier)
		MyBase.New(ds, targetTable)
	End Sub

	Protected Overrides Function StageFile(fileEntry As FileEntry, engine As EngineContext) As String
		Dim LocalFile = GetLocalFile(fileEntry, engine)

		' The trailing slash makes PUT, COPY and REMOVE address the folder rather than a single
		' file name.
		Dim StageFolder = $"@~/{ParquetImporter.NewStagingFolder}/"

		' USER stage area: @~

		Dim message = String.Format(Language.Literals.UploadingParquetFileParenthesesParameterDashParameterMb, LocalFile.Name, LocalFile.Mb)

		DataSource.ExecuteVanillaNonQuery(PutSql(LocalFile, StageFolder), message, engine)

		Return StageFolder
	End Function

	Protected Friend Function PutSql(localFile As IO.FileInfo, stageFolder As String) As String
		Dim localFileResource = $"file://{IO.Path.GetFullPath(localFile.ToString).Replace("\"c, "/"c)}"
		' AUTO_COMPRESS = FALSE keeps the staged file as plain Parquet, and OVERWRITE = TRUE
		' replaces a staged file of the same name.
		Return $"PUT '{localFileResource}' {stageFolder} AUTO_COMPRESS = FALSE OVERWRITE = TRUE".NoTranslate
	End Function

	Protected Friend Overrides Function CopySql(stageFolder As String) As String
		' The Snowflake dialect is fixed here rather than read from the data source.
		Dim fullTableName = TargetTable.TableNameForDialect(SqlDialect.Snowflake)

		Dim sb As New Text.StringBuilder

		sb.AppendLine($"COPY INTO {fullTableName}".NoTranslate)
		sb.AppendLine($"FROM {stageFolder}".Tabulado.NoTranslate)
		sb.AppendLine("FILE_FORMAT = (TYPE = 'PARQUET' USE_LOGICAL_TYPE = TRUE)".Tabulado)
		' Si queremos sobreescribir registros existentes usa MERGE INTO. FORCE carga los archivos aunque ya hayan sido cargados antes.
		sb.AppendLine("FORCE = TRUE".Tabulado)
		' Columns are matched by name, ignoring case, so the file's column order does not need to
		' match the table's.
		sb.AppendLine("MATCH_BY_COLUMN_NAME = CASE_INSENSITIVE;".Tabulado)

		Return sb.ToString.TrimAllWhitespace
	End Function

	Protected Overrides Sub RemoveStagedFile(stageFolder As String, engine As EngineContext)

		Const Message As String = "Eliminando storage temporal en SNOWFLAKE"
		Dim sqlEliminarStorage = RemoveSql(stageFolder)
		Me.DataSource.ExecuteVanillaNonQuery(sqlEliminarStorage, Message, engine)
	End Sub

	Protected Friend Function RemoveSql(stageFolder As String) As String
		' Removes the whole staging folder with everything PUT into it.
		Return $"REMOVE {stageFolder}".NoTranslate
	End Function
End Class
