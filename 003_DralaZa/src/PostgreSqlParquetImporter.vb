' Loads a Parquet file into PostgreSQL. It reads a local copy through ParquetDataReader and passes
' that reader to the data source's bulk copy with the caller's timeout. The reader is disposed
' when the copy returns.
Imports Sydadex
Imports ValmeZo
Imports Sydadex.Sql

Public Class PostgreSqlParquetImporter
	Inherits ParquetImporter

	Public Sub New(ds As IDataSource, targetTable As IIdentifier)
		MyBase.New(ds, targetTable)
	End Sub

	Protected Overrides Sub ImportCore(fileEntry As FileEntry, timeout As Integer, engine As EngineContext)
		Dim LocalFile = GetLocalFile(fileEntry, engine)
		Using DataReader = New ParquetDataReader(LocalFile.ToFileLocation)
			Me.DataSource.ExecuteBulkCopy(DataReader, TargetTable, timeout, engine)
		End Using
	End Sub

End Class
