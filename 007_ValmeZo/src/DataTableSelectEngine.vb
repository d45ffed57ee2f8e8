' Runs a parsed query against an in-memory DataTable and returns a new table with one Object-typed
' column per query column, named by its alias. The constructor splits the query's columns into
' dimensions and measures. Execute passes rows through filter, group, having, order and top steps
' in that order. Dimension values are computed once per filtered row, and measure values once per
' group from that group's source rows.
Imports Sydadex.Sql
Imports System.Data.DataTableExtensions

Public Class DataTableSelectEngine

    Private ReadOnly Property SourceTable As DataTable
    Private ReadOnly Property Query As ISydadexConsulta
    Private ReadOnly Property QueryColumns As List(Of ISydadexColumn)
    Private ReadOnly Property MeasureColumns As List(Of ISydadexColumn)
    Private ReadOnly Property DimensionColumns As List(Of ISydadexColumn)

    Public Sub New(query As ISydadexConsulta, source As DataTable)
        _Query = query
        _SourceTable = source
        ' For a select-all query, each source column is parsed as its own single-column query, so
        ' it yields a column object like an explicitly listed one.
        If IsSelectAsterisk(query) Then
            _QueryColumns = (From dc In SourceTable.DataColumns Select ($"SELECT {dc.ColumnName.EncorchetaSiToca};".NoTranslate.ToSydadexConsulta.Columns.Single)).ToList
        Else
            _QueryColumns = query.Columns.ToList
        End If
        ' A column is a measure exactly when its expression IsMeasure, so the two lists together
        ' hold every query column.
        _DimensionColumns = (From c In QueryColumns Where Not c.Expression.IsMeasure).ToList
        _MeasureColumns = (From c In QueryColumns Where c.Expression.IsMeasure).ToList
    End Sub

    Public Function Execute() As DataTable
        Dim outputTable As New DataTable
        ' Output rows are created from outputTable, so its columns must exist before FilterStep
        ' calls NewRow.
        QueryColumns.ForEach(Sub(column) outputTable.Columns.Add(New DataColumn(column.Alias, GetType(Object))))
        Dim filteredRows As IEnumerable(Of FilteredRow) = FilterStep(outputTable, SourceTable.DataRows)
        Dim groupedRows As IEnumerable(Of DataRow) = GroupByStep(filteredRows)
        Dim havingRows As IEnumerable(Of DataRow) = HavingStep(groupedRows)
        Dim orderedRows As IEnumerable(Of DataRow) = OrderByStep(havingRows)
        Dim topRows As IEnumerable(Of DataRow) = TopStep(orderedRows)
        outputTable.AddRows(topRows)
        Return outputTable
    End Function

    ''' <summary>
    ''' Pairs a source row with the output row built from it, so grouping can still reach the
    ''' original values for aggregation.
    ''' </summary>
    Private Class FilteredRow
        Public Property InputRow As DataRow
        Public Property OutputRow As DataRow
    End Class

    Private Class RowGroup
        Public Property OutputRow As DataRow
        Public Property SourceRows As New List(Of DataRow)

        Public Sub New(row As DataRow)
            OutputRow = row
        End Sub

        Public Sub Add(sourceRow As DataRow)
            SourceRows.Add(sourceRow)
        End Sub

        Public Function BelongsToGroup(row As DataRow) As Boolean
            Return row.IsRowEqualAs(OutputRow)
        End Function
    End Class

    Private Iterator Function FilterStep(dt As DataTable, rows As IEnumerable(Of DataRow)) As IEnumerable(Of FilteredRow)
        For Each r In rows
            Dim pr As ExpressionDictionary = r.ToExpressionDictionary
            ' Predicates see the source row's values, and rows that fail them are dropped before
            ' any column is evaluated.
            If Query.Predicates.EvaluatePredicate(pr) Then
                Dim row As DataRow = dt.NewRow
                For Each c In DimensionColumns
                    ' Only dimension columns are filled here; measure columns stay empty until
                    ' GroupByStep.
                    row(c.Alias) = c.Expression.Evaluate(pr)
                Next
                Yield New FilteredRow With {.InputRow = r, .OutputRow = row}
            End If
        Next
    End Function

    Private Function GroupByStep(filteredRows As IEnumerable(Of FilteredRow)) As IEnumerable(Of DataRow)
        Dim hasAggregates As Boolean = MeasureColumns.Any
        Dim hasDimensions As Boolean = DimensionColumns.Any
        If hasDimensions Then
            ' Sorting on every dimension puts equal dimension values next to each other, which the
            ' single-pass grouping below relies on; unsorted repeats of a key would otherwise form
            ' separate groups.
            Dim sortedRows = filteredRows.OrderBy(Function(pair) pair.OutputRow(DimensionColumns.First.Alias))
            For Each c In DimensionColumns.Skip(1)
                sortedRows = sortedRows.ThenBy(Function(pair) pair.OutputRow(c.Alias))
            Next
            filteredRows = sortedRows
        End If
        ' With no measures, each filtered row passes through as is, and duplicate rows are kept.
        If Not hasAggregates Then Return filteredRows.Select(Function(pair) pair.OutputRow)
        Dim rowGroups As New List(Of RowGroup)
        Dim lastGroup As RowGroup = Nothing
        For Each pair In filteredRows
            ' A new group starts whenever the row differs from the current group's output row. For
            ' example, sorted keys A, A, B give two groups, the first with two source rows.
            If lastGroup Is Nothing OrElse Not lastGroup.BelongsToGroup(pair.OutputRow) Then
                lastGroup = New RowGroup(pair.OutputRow)
                rowGroups.Add(lastGroup)
            End If
            lastGroup.Add(pair.InputRow)
        Next
        For Each group In rowGroups
            Dim sourceGroup As DataTable = group.SourceRows.CopyToDataTable
            For Each c In MeasureColumns
                ' Measures get no per-row dictionary; they are evaluated over a table copied from
                ' the group's source rows.
                group.OutputRow(c.Alias) = c.Expression.Evaluate(CType(Nothing, ExpressionDictionary), sourceGroup)
            Next
        Next
        Return rowGroups.Select(Function(group) group.OutputRow)
    End Function

    Private Function HavingStep(inputRows As IEnumerable(Of DataRow)) As IEnumerable(Of DataRow)
        If Query.Having Is Nothing Then Return inputRows
        ' HAVING is evaluated against output rows, after grouping and aggregation, not against
        ' source rows.
        Return inputRows.Where(Function(r) Query.Having.EvaluatePredicate(r.ToExpressionDictionary))
    End Function

    Private Function OrderByStep(inputRows As IEnumerable(Of DataRow)) As IEnumerable(Of DataRow)
        If Query.OrderBy.IsNullOrEmpty Then Return inputRows
        Dim firstItem = Query.OrderBy.First
        ' The first ORDER BY item sets the primary sort, and later items only break ties, each in
        ' its own direction.
        Dim orderedRows As IOrderedEnumerable(Of DataRow) =
            If(firstItem.IsDescending,
               inputRows.OrderByDescending(Function(row) firstItem.Expression.Evaluate(row.ToExpressionDictionary)),
               inputRows.OrderBy(Function(row) firstItem.Expression.Evaluate(row.ToExpressionDictionary)))
        For Each item In Query.OrderBy.Skip(1)
            orderedRows = If(item.IsDescending,
                        orderedRows.ThenByDescending(Function(row) item.Expression.Evaluate(row.ToExpressionDictionary)),
                        orderedRows.ThenBy(Function(row) item.Expression.Evaluate(row.ToExpressionDictionary)))
        Next
        Return orderedRows
    End Function

    Private Function TopStep(inputRows As IEnumerable(Of DataRow)) As IEnumerable(Of DataRow)
        If Not Query.IsTop Then Return inputRows
        ' Take runs after ordering, so TOP keeps the first TopLimit sorted rows; a shorter input
        ' is returned whole.
        Return inputRows.Take(Query.TopLimit)
    End Function

End Class
