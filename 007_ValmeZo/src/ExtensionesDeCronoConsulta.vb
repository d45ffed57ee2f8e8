Imports System.Data
Imports System.Runtime.CompilerServices
Imports Sydadex.Sql

Public Module ExtensionesDeCronoConsulta
    <Extension> Public Function ToQueryStatement(query As ICronoConsulta) As IQueryStatement
        Return query.ToStatement
    End Function

    <Extension> Public Function SQL(Query As ICronoConsulta) As String
        Dim s As IStatement = Query.RenreVo.TryToStatement
        Dim context As EngineContext = Nothing
        ' RenreVo that cannot be turned into a statement gives Nothing rather than throwing.
        If s Is Nothing Then Return Nothing
        ' Transpiles with a Nothing context. Single throws unless exactly one statement results.
        Return s.Transpile(context).Single()
    End Function

    <Extension> Public Function IsSelectAsterisk(query As ICronoConsulta) As Boolean
        ' Only a lone "*" column counts. A star next to other columns does not.
        Return query.Columns.Count = 1 AndAlso query.Columns.Single.Expression.RenreVo = "*"
    End Function

    <Extension> Public Sub ReplaceColumnsFromStatisticsTable(query As ICronoConsulta, dtStatistics As DataTable)
        ' Each row's ColumnName cell becomes one column, in row order.
        ReplaceColumns(query, dtStatistics.DataRows.Select(Function(row) row(StatisticsColumns.ColumnName.ToString).ToString))
    End Sub

    <Extension> Public Sub ReplaceColumns(query As ICronoConsulta, columnsRenreVo As IEnumerable(Of String))
        ' Replaces the columns rather than appending. Empty input leaves the query with no
        ' columns. Each column is read as DataTableSelectEngine reads one: the column of SELECT <column>;.
        query.Columns = columnsRenreVo.Select(Function(columna) $"SELECT {columna};".NoTranslate.ToSydadexConsulta.Columns.Single).ToList
    End Sub

    <Extension> Public Function GetColumnsInfos(query As ICronoConsulta, context As TranspileContext) As List(Of ColumnInfo)
        Return context.Connection.GetColumnsInfos(query, context.EngineContext)
    End Function

    ''' <summary>
    ''' The query reads no table (its columns and filter name only columns, as SELECT [x]; does): it runs on a table
    ''' given to it (ExecuteTemplate).
    ''' </summary>
    <Extension> Public Function IsTemplateFrom(query As ICronoConsulta) As Boolean
        Return query.Columns.All(Function(c) c.Expression Is Nothing OrElse Not c.Expression.TablesUsed.Any) AndAlso
            (query.Predicates Is Nothing OrElse Not query.Predicates.TablesUsed.Any)
    End Function

    <Extension> Public Function ExecuteTemplate(query As ICronoConsulta, sourceTable As DataTable) As DataTable
        Dim engine As New DataTableSelectEngine(query, sourceTable)
        ' Only queries marked as a template FROM can run against a DataTable. Any other query
        ' throws.
        If Not query.IsTemplateFrom Then Throw New NotExpectedException
        Return engine.Execute
    End Function

    ''' <summary>The query's rows with no MaxRows limit of the engine (IgnoreMaxRowsLimit).</summary>
    <Extension> Public Function ExecuteQueryReturningAllRows(query As ICronoConsulta, engine As EngineContext) As DataTable
        Dim action As New QueryExecutionAction(engine?.Connection, query.ToQueryStatement) With {.IgnoreMaxRowsLimit = True}
        Return action.ExecuteQuery(engine)
    End Function

    ''' <summary>Drops the ORDER BY of the query (its rows are only counted or described).</summary>
    <Extension> Public Sub RemoveOrderBy(query As IQueryStatement)
        Dim consulta = TryCast(query, ICronoConsulta)
        If consulta IsNot Nothing Then consulta.OrderBy = New List(Of ISydadexOrderItem)
    End Sub

    ''' <summary>Drops the CHECKSNOWFLAKE mark of the query.</summary>
    <Extension> Public Sub RemoveCheckSnowflake(query As IQueryStatement)
        Dim consulta = TryCast(query, ICronoConsulta)
        If consulta IsNot Nothing Then consulta.Checksnowflake = False
    End Sub
End Module
