' Generates the SQL for a per-column profile of an arbitrary query: row count, null count,
' distinct count, uniqueness, nullability and non-null share. RenreVo reads only the query's
' schema to learn its columns and turns them into an inline table of positions, names and types.
' It then cross-applies one aggregate pass over the query, and PivotCases maps the per-column
' counts from that pass back onto each column row. SpecificColumns and PivotCase must name the
' counters identically, as [column$Statistic], for the pivot to find them.
Imports Sydadex.Sql
Imports System.Text

Partial Public Class StatisticsSydadexView

    Public ReadOnly Property ColumnNames As IEnumerable(Of String) Implements ISydadexView.ColumnNames
    Public Function RenreVo(request As TranspileContext) As String Implements ISydadexView.RenreVo
        Dim ec = request.EngineContext
        Dim context As EngineContext = CType(ec, EngineContext)

        ' Both removals act on Query before its schema is read and before Query.RenreVo is
        ' rendered inside the cross-applied aggregate below.
        Query.RemoveCheckSnowflake
        Query.RemoveOrderBy


        ' Schema-only execution yields one row per result column; the actual counts come later
        ' from the generated SQL.
        Dim dt = ec.Connection.ExecuteQuerySchemaOnly(Query, context)

        Dim columnsInfo = New List(Of Dictionary(Of String, Object))
        Dim itemsCount As Integer = 0
        Dim valueColumnNames = New List(Of String)
        Dim dialect = dt.GetSqlDialect

        ' Every column gets a 1-based Position, but only columns whose type is not image, binary
        ' or text are counted. For columns a int and b text, columnsInfo holds rows 1 a and 2 b,
        ' while valueColumnNames holds only a.
        For Each row As DataRow In dt.DataRows
            Dim columnName = row.GetColumnNameFromSchemaRow
            Dim dataType = row.DataTypeTypeFromSchemaRow
            If dataType.IsImageBinaryOrText = False Then
                valueColumnNames.Add(columnName)
            End If
            itemsCount += 1
            columnsInfo.Add(New Dictionary(Of String, Object) From {
                    {StatisticsColumns.Position.ToString, itemsCount},
                    {StatisticsColumns.ColumnName.ToString, columnName},
                    {StatisticsColumns.DataType.ToString, dataType.DialectFullName(dialect)}
                    })
        Next

        Dim columnsName = "[columns]"
        Dim statsName = "stats"

        Dim sql = New StringBuilder

        sql.AppendLine($"SELECT")
        sql.AppendLine(Tabulado($"{StatisticsColumns.Position},"))
        sql.AppendLine(Tabulado($"{StatisticsColumns.ColumnName},"))
        sql.AppendLine(Tabulado($"{StatisticsColumns.DataType},"))
        sql.AppendLine(Tabulado($"{StatisticsColumns.RowsCount},"))
        ' A column is UNIQUE when it has no nulls and its distinct count equals the row count,
        ' e.g. 100 rows, 0 nulls and 100 distinct values.
        sql.AppendLine($"if({StatisticsColumns.NullValues}=0 and {StatisticsColumns.DistinctValues}={StatisticsColumns.RowsCount},'{UniqueValue}') {StatisticsColumns.IsUnique},".Tabulado.NoTranslate)
        sql.AppendLine($"if({StatisticsColumns.NullValues}=0,'{NotNullValue}','{NullValue}') {StatisticsColumns.Nullable},".Tabulado.NoTranslate)
        sql.AppendLine(Tabulado($"{StatisticsColumns.NullValues},"))
        sql.AppendLine(Tabulado($"{StatisticsColumns.RowsCount}-{StatisticsColumns.NullValues} {StatisticsColumns.NotNullValues},"))
        sql.AppendLine($"divide({StatisticsColumns.NotNullValues},{StatisticsColumns.RowsCount}) {StatisticsColumns.PctNotNullValues},".Tabulado.NoTranslate)
        sql.AppendLine(Tabulado($"{StatisticsColumns.DistinctValues}"))


        sql.AppendLine("SELECT")
        sql.AppendLine(Tabulado($"{columnsName}.{StatisticsColumns.Position},"))
        sql.AppendLine(Tabulado($"{columnsName}.{StatisticsColumns.ColumnName},"))
        sql.AppendLine(Tabulado($"{columnsName}.{StatisticsColumns.DataType},"))
        sql.AppendLine(Tabulado($"{statsName}.{StatisticsColumns.RowsCount},"))
        ' One CASE per statistic maps each column row to its own counter; a skipped text column
        ' such as b matches no WHEN and gets NULL counts.
        sql.AppendLine(Tabulado(PivotCases(columnsName, valueColumnNames).JoinCommaLines))

        sql.AppendLine("FROM (".NoTranslate)
        sql.AppendLine(columnsInfo.ToDataTable(CType(Nothing, IIdentifier)).TableToRenreVo.TabuladoTalCual)
        sql.AppendLine($") {columnsName}")

        ' The applied subquery does not refer to [columns], so each column row is paired with the
        ' same aggregates taken over Query.
        sql.AppendLine("CROSS APPLY (")
        sql.AppendLine("SELECT".Tabulado)
        sql.AppendLine($"count(*) {StatisticsColumns.RowsCount},".Tabulado.Tabulado.NoTranslate)
        sql.AppendLine(valueColumnNames.SelectMany(Function(cn) SpecificColumns(cn)).JoinCommaLines.Tabulado.Tabulado)
        sql.AppendLine(Query.RenreVo.TrimEndWhitespaces.TabuladoTalCual)
        sql.AppendLine($") {statsName}")
        Return sql.ToString
    End Function

    Private Function PivotCase(columnName As String, valueColumnNames As IEnumerable(Of String), aliasName As StatisticsColumns) As String
        Dim sql = New StringBuilder
        sql.AppendLine($"CASE {columnName}.{StatisticsColumns.ColumnName}".NoTranslate)
        For Each cn In valueColumnNames
            sql.AppendLine($"WHEN '{cn}' THEN [{cn}${aliasName}]".Tabulado.NoTranslate)
        Next
        sql.Append($"END {aliasName}".NoTranslate)
        Return sql.ToString
    End Function

    Private Iterator Function SpecificColumns(cn As String) As IEnumerable(Of String)
        Yield $"countdistinct([{cn}]){vbTab}[{cn}${StatisticsColumns.DistinctValues}]".NoTranslate
        Yield $"countif([{cn}] IS NULL){vbTab}[{cn}${StatisticsColumns.NullValues}]".NoTranslate
    End Function

    Private Iterator Function PivotCases(columnName As String, valueColumnNames As IEnumerable(Of String)) As IEnumerable(Of String)
        Yield PivotCase(columnName, valueColumnNames, StatisticsColumns.NullValues)
        Yield PivotCase(columnName, valueColumnNames, StatisticsColumns.DistinctValues)
    End Function


End Class
