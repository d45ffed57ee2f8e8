''' <summary>
''' Runs a query against a shared context and yields script statements that add missing columns.
''' </summary>
Public Interface IQueryExecutor
    Function Execute(query As ICronoConsulta, engine As ISharedContext) As DataTable
    Function AddMissingColumnsCode(query As IEtlStatement, engine As ISharedContext) As IEnumerable(Of String)
End Interface
