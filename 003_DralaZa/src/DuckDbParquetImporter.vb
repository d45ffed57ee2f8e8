' Loads a Parquet file into DuckDB without any upload. StageFile returns the location string of a
' local copy, and CopySql reads that file directly with COPY ... FROM '<path>' (FORMAT PARQUET).
Imports Sydadex
Imports ValmeZo
Imports Sydadex.Sql

Public Class DuckDbParquetImporter
	Inherits CopyStatementParquetImporter

	Sub New(ds As IDataSource, targetTable As IIdentifier)
		MyBase.New(ds, targetTable)
	End Sub

	Protected Overrides Function StageFile(fileEntry As FileEntry, engine As EngineContext) As String
		Return GetLocalFile(fileEntry, engine).ToFileLocation.Localizator
	End Function

	Protected Friend Overrides Function CopySql(localPath As String) As String
		Dim fullTableName = TargetTable.TableNameForDialect(DataSource.Dialect)
		Return $"COPY {fullTableName} FROM '{localPath}' (FORMAT PARQUET)".NoTranslate
	End Function
End Class
