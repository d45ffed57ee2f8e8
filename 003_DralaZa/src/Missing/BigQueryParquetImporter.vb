Imports ValmeZo
Imports Sydadex.Sql

''' <summary>BigQuery has no COPY of local files: the rows are read and inserted through the provider's bulk copy.</summary>
Public Class BigQueryParquetImporter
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
