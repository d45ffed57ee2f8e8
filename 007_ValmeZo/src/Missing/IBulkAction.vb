Imports Sydadex.Sql

''' <summary>
''' Settings every bulk-load action hands to the table actions it creates (BulkOdbcAction,
''' BulkOdbcTableAction, BulkSqlServerTableAction, BulkTableAction copy them from their parent).
''' </summary>
Public Interface IBulkAction
    Property CleanMode As CleanTableMode
    Property CommandTimeout As Integer
    Property CreateIfNotExists As Boolean
    Property SkipEmptyTables As Boolean
    Property Parameters As IEnumerable(Of IQueryStatement)
    ReadOnly Property SourceConnection As IDataSource
End Interface
