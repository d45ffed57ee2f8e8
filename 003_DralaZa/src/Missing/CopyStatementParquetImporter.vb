Imports ValmeZo
Imports Sydadex.Sql

''' <summary>
''' Importer for engines that load Parquet with their own COPY statement: the file is staged where
''' the engine reads it, the COPY runs, and the staged file is removed even when the COPY fails.
''' </summary>
Public MustInherit Class CopyStatementParquetImporter
    Inherits ParquetImporter

    Sub New(ds As IDataSource, targetTable As IIdentifier)
        MyBase.New(ds, targetTable)
    End Sub

    ''' <summary>Puts the file where the engine reads it; returns the path the COPY statement names.</summary>
    Protected MustOverride Function StageFile(fileEntry As FileEntry, engine As EngineContext) As String

    Protected Friend MustOverride Function CopySql(stagedPath As String) As String

    ''' <summary>Nothing to remove by default (the file was not copied, or the base class deletes its temporary copies).</summary>
    Protected Overridable Sub RemoveStagedFile(stagedPath As String, engine As EngineContext)
    End Sub

    Protected Overrides Sub ImportCore(fileEntry As FileEntry, timeout As Integer, engine As EngineContext)
        Dim stagedPath = StageFile(fileEntry, engine)
        Try
            DataSource.ExecuteVanillaNonQuery(CopySql(stagedPath), $"COPY {TargetTable.FullName}".NoTranslate, engine)
        Finally
            RemoveStagedFile(stagedPath, engine)
        End Try
    End Sub

End Class
