' Expands a parent that carries a Data query into child objects, one per returned row, each built
' by calling the parent's own type's constructor with (parent, row). The children are then either
' run as sub-actions of the parent or read as tables and concatenated. ReadTable serves both the
' sequential and the parallel read, updating counters shared by reference and reporting progress.
Imports Sydadex.Sql
Public Module ExtensionesDeHasDataProperty

    <Runtime.CompilerServices.Extension()>
    Public Function GetChilds(parent As IHasDataProperty, context As EngineContext) As List(Of IHasDataProperty)
        ' Uses the context's connection as the data source.
        Return GetChilds(parent, context.Connection, context)
    End Function

    <Runtime.CompilerServices.Extension()>
    Public Function GetChilds(parent As IHasDataProperty, ds As IDataSource, engine As EngineContext) As List(Of IHasDataProperty)
        'Calculamos el estado del vinculo en el servidor (si hay elementos, etc)
        If parent.Data Is Nothing Then Throw New NotExpectedException
        ' Each row becomes a new instance of the parent's runtime type, so that type needs a
        ' constructor taking the parent and a row.
        Dim result = (From row In ds.ExecuteQuery(parent.Data.Describe(Language.Literals.DataBetweenQuotesQueryExecution), engine).DataRows
                      Select New With {.row = row, .child = parent.GetType.InvokeConstructor(New Object() {parent, row})}).ToList.Select(Function(e) CType(e.child, IHasDataProperty)).ToList
        ' A null child raises instead of returning a partial list.
        If result.Any(Function(i) i Is Nothing) Then Throw New NotExpectedException
        Return result
    End Function

    <Runtime.CompilerServices.Extension()>
    Public Sub ExecuteDataActions(parent As IHasDataProperty, context As EngineContext)
        ' Cast is lazy, so a child that is not an EngineAction fails only when AddSubActions
        ' enumerates it.
        Dim subActions = GetChilds(parent, context).Cast(Of EngineAction)
        Dim asEngineAction = DirectCast(parent, EngineAction)
        asEngineAction.AddSubActions(subActions)
        ' The parent's SubActions list is run after the children were added, using the parent's
        ' parallelism settings.
        ExecuteSubActions(asEngineAction, asEngineAction.SubActions.ToList, parent.MaxDegreeOfParallelism, parent.ParallelExecution, context)
    End Sub

    <Runtime.CompilerServices.Extension()>
    Public Function ConcatenateTables(parent As IHasDataProperty, context As TranspileContext) As DataTable
        Dim datasList = GetChilds(parent, context.EngineContext)
        ' One slot per child keeps tables in child order even when they are filled in parallel.
        Dim tables(datasList.Count - 1) As DataTable
        Dim completed = 0 : Dim totalRows = 0 : Dim tt = Date.Now
        If parent.ParallelExecution Then
            Dim poptions As New ParallelOptions With {.MaxDegreeOfParallelism = parent.MaxDegreeOfParallelism}
            ' Each parallel iteration gets a cloned context; a False result stops new iterations
            ' from starting.
            Parallel.For(0, datasList.Count, poptions, Sub(index, loopState) If Not ReadTable(datasList, index, tables, context.Clone, completed, totalRows, tt) Then loopState.Stop()
                                                                               )

        Else
            For index = 0 To datasList.Count - 1
                If Not ReadTable(datasList, index, tables, context, completed, totalRows, tt) Then Exit For
            Next
        End If
        ' SkipNulls drops slots left empty when reading stopped early.
        Return tables.SkipNulls.ConcatenateTables(context.EngineContext)
    End Function

    Private Function ReadTable(rows As List(Of IHasDataProperty), index As Int32, tables() As DataTable, context As TranspileContext, ByRef count As Int32, ByRef totalRows As Int32, ByRef lastTime As Date) As Boolean
        Dim discardNonSchemaTables As Boolean = False
        ' Every child must be a DataTableCronoView.
        Dim table = DirectCast(rows(index), DataTableCronoView).Table(context)
        tables(index) = table
        ' Interlocked returns the new values, so iteration is this call's ordinal and r the
        ' running row total.
        Dim iteration = Threading.Interlocked.Increment(count) : Dim r = Threading.Interlocked.Add(totalRows, table.DataRows.Count)
        ' Progress is written every 20th table or once the elapsed-time check exceeds 10; with 40
        ' children, iteration 20 reports 20 and 50%.
        If lastTime.SecondsElapsed(2) > 10 OrElse (iteration Mod 20 = 0) Then
            lastTime = Date.Now
            context.EngineContext?.WriteText(String.Format(Language.Literals.ProcessedParameterRowsParameterBetweenParenthesesElipsis, iteration, (iteration / rows.Count).ToString("P0")))
        End If
        If discardNonSchemaTables AndAlso
            r > 100 Then
            context.EngineContext?.WriteText(String.Format(Language.Literals.TheReadingIsInterruptedAsTheOnlyInterestIsObtainingTheSchemaParenthesesRowsReadParameter, r))
            Return False
        Else
            Return True
        End If
    End Function

End Module
