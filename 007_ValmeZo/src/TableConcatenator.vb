Imports Sydadex.Sql

Public NotInheritable Class TableConcatenator

    ''' <summary>
    ''' Devuelve la concatenación de algunas columnas SQLFunction aplicadas a todos los datarows de un iQueryStatement, según una columna IDataFunctions
    ''' </summary>
    Public Shared Function ConcatenateTables(data As IQueryStatement, context As ISharedContext, tableFunctionCreator As Func(Of DataRow, ITableFunction)) As DataTable
        ' Runs one table function per returned row. Empty tables are dropped and the order is
        ' kept.
        ' The query runs on the engine of the context (an engine, or the transpile context of one).
        Dim engine = If(TryCast(context, EngineContext), CType(TryCast(context, TranspileContext)?.EngineContext, EngineContext))
        Dim result = data.ExecuteQuery(engine).DataRows.
            Select(Function(row) New With {.row = row, .fn = tableFunctionCreator(row)}).
            Select(Function(a) New With {a, .tab = a.fn.Table(context)}).
            Where(Function(a) a.tab.DataRows.Count > 0).
            Select(Function(a) a.tab).ToList
        ' The first non-empty table takes in the others' rows in place and is returned.
        Dim factTable = result.FirstOrDefault
        ' The count is read after LogTask returns.
        context.Logger.LogTask(Sub() factTable.ImportRows(result.Skip(1)), Language.Literals.ConcatenateTables).Text = String.Format(Language.Literals.ConcatenateTablesParenthesesParameterRecords, factTable.DataRows.Count)

        Return factTable
    End Function
End Class
