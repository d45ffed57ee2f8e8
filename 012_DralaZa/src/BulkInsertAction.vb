' Prepares and then fills the destination tables named by each query's "targetTable" tag. It first
' runs one preparation pass over all tables, in reverse order of Data. It then makes a second pass
' in Data order, building a BulkInsertTableAction for each query and running it through the
' engine. That action shares this action's Connection, Source and CreateIfNotExists settings. A
' query without the tag stops the whole action with a SydadexException.
Imports ValmeZo
Imports Sydadex.Sql

''' <summary>
''' It performs bulk insertions in relational databases.
''' </summary>
<SDL("BULK INSERT")>
<Category("Bulk")>
Public Class BulkInsertAction
    Inherits EngineAction

    Public Overloads Property Connection As IDataSource
    Public Overloads Property Source As IDataSource
    Public Overloads Property Data As IEnumerable(Of ISydadexConsulta)
    Public Property TruncateOnStart As Boolean
    Public Property DeleteOnStart As Boolean
    Public Property DropIfExists As Boolean
    Public Property CreateIfNotExists As Boolean

    Protected Overrides Sub Invoke(engine As EngineContext, logger As CronoLogger)

        Dim _ActualDatasource As IDataSource = Connection.ActualDatasource

        ' Enumerable.Reverse buffers the whole iterator before yielding anything, so a missing tag
        ' throws before any DROP, TRUNCATE or DELETE runs.
        For Each TableToLoad As String In TablesToLoad.Reverse

            ' At most one preparation statement runs per table, with drop taking precedence over
            ' truncate and truncate over delete. With none set, existing rows stay.
            If Me.DropIfExists Then
                ExecuteNonQuery(_ActualDatasource, $"DROP TABLE IF EXISTS {TableToLoad}", engine)
            ElseIf Me.TruncateOnStart Then
                ExecuteNonQuery(_ActualDatasource, $"TRUNCATE TABLE {TableToLoad}", engine)
            ElseIf Me.DeleteOnStart Then
                ExecuteNonQuery(_ActualDatasource, $"DELETE FROM {TableToLoad}", engine)
            End If

        Next

        For Each Consulta In Me.Data

            Dim _Salida As StringDictionary(Of Object) = Consulta.Tags
            ' Single throws unless transpiling yields exactly one statement, so a query that
            ' expands to several aborts the load.
            Dim _Sql As String = Consulta.Transpile(engine).Single

            ' Only TargetTable receives the ToIdentifier form; the preparation statements and the
            ' log line use the raw tag value.
            Dim targetTable As String = _Salida.Eval(Of String)("targetTable")
            Dim Insert As New BulkInsertTableAction With {
                   .Connection = Connection,
                   .Source = Source,
                   .Data = Consulta,
                   .TargetTable = targetTable.ToIdentifier,
                   .CreateIfNotExists = Me.CreateIfNotExists
                }

            engine.Execute(Insert)

            logger.WriteLine(String.Format(Language.Literals.PerformedBulkInsertOnParameter, targetTable))

        Next

    End Sub

    ''' <summary>
    ''' Lazy iterator: nothing is validated until it is enumerated, and a Nothing tag fails at that
    ''' query.
    ''' </summary>
    Private Iterator Function TablesToLoad() As IEnumerable(Of String)
        For Each Consulta In Me.Data
            Dim targetTable As String = Consulta.Tags.Eval(Of String)("targetTable")
            If targetTable Is Nothing Then Throw New SydadexException(Language.Literals.DestinationTableMustBeSpecifiedIntoTargetTableTag)
            Yield targetTable
        Next
    End Function

End Class
