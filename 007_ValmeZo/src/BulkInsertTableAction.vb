' Copies the rows of a source query into a destination table by streaming a data reader into
' SqlBulkCopy. Invoke resolves both data sources through the engine and optionally clears the
' target. It then runs the create-table statement built from the query and the destination
' dialect, opens a reader on the transpiled select, and writes the rows to the table named by
' TargetTable.
Imports Sydadex.Sql
Imports Microsoft.Data.SqlClient
Imports System.Data.Common

''' <summary>
''' Bulkinsert de una tabla
''' </summary>
Public Class BulkInsertTableAction
    Inherits EngineAction

    Public Property Connection As IDataSource

    Public Property Source As IDataSource

    Public Property Data As ICronoConsulta

    Public Property TruncateOnStart As Boolean

    Public Property DeleteOnStart As Boolean

    Public Property DropIfExists As Boolean

    Public Property CreateIfNotExists As Boolean

    ''' <summary>
    ''' Tabla a cargar
    ''' </summary>
    Public Property TargetTable As IIdentifier

    Public Overrides Sub Invoke(engine As EngineContext)
        Dim destinationConnection = Connection.ActualDatasource(engine)
        Dim sourceConnection = Source.ActualDatasource(engine)

        ' The clearing flags are applied by priority, and at most one statement runs: DropIfExists
        ' beats TruncateOnStart, which beats DeleteOnStart. For example, with Drop and Truncate
        ' both True, only the DROP runs.
        If DropIfExists Then
            ExecuteNonQuery(destinationConnection, $"DROP TABLE IF EXISTS {TargetTable.FullName}", engine)
        Else
            If TruncateOnStart Then
                ExecuteNonQuery(destinationConnection, $"TRUNCATE TABLE {TargetTable.FullName}", engine)
            Else
                If DeleteOnStart Then
                    ExecuteNonQuery(destinationConnection, $"DELETE FROM {TargetTable.FullName}", engine)
                End If
            End If
        End If

        ' Single requires the transpiled query to produce exactly one statement; zero or several
        ' throw InvalidOperationException.
        Dim SqlSelect = Data.Transpile(engine).Single

        ' The statement is built from the query's columns in the destination dialect, so a table
        ' dropped above is recreated before the copy.
        Dim createTableSql = sourceConnection.CreateTableIfNotExistsRenreVo(Data, TargetTable, destinationConnection.Dialect)

        destinationConnection.ExecuteNonQuery(createTableSql, engine)

        ' se crea la bulk copy

        Using sourceDbConnection As DbConnection = sourceConnection.CreateDbConnection(engine)
            Using sqlCmd As DbCommand = sourceDbConnection.CreateDbCommand(SqlSelect)
                Using reader = sqlCmd.ExecuteReader()
                    ' SqlBulkCopy opens its own connection from the destination connection string,
                    ' separate from the source connection that feeds the reader.
                    Dim bulkCopy = New SqlBulkCopy(destinationConnection.ActualConnectionString(engine), SqlBulkCopyOptions.Default)
                    ' Zero means the copy never times out, so long loads are not cut off.
                    bulkCopy.BulkCopyTimeout = 0     ' Sin timeout de copia.

                    '###########################################################
                    ' Mapeo de Columnas
                    ' este mapeo hay que hacerlo segun columna TargetColumn. Es importante mantener el orden
                    For Each TargetColumn In Data.Columns
                        ' Each query column is mapped by its alias to a destination column with
                        ' the same name, so the created table must use these aliases as column
                        ' names.
                        bulkCopy.ColumnMappings.Add(TargetColumn.Alias, TargetColumn.Alias)
                    Next
                    '
                    '###########################################################

                    bulkCopy.DestinationTableName = TargetTable.FullName
                    bulkCopy.WriteToServer(reader)
                End Using
            End Using
        End Using

        ' writeinlog
        Logger.WriteLine(String.Format(Language.Literals.PerformedBulkInsertOnParameter, TargetTable.FullName))
    End Sub
End Class
