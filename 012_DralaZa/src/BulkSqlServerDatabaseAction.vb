' Bulk-loads a list of tables or SELECT statements from a SQL Server data source into a target
' schema on the engine connection. CreateActions turns each entry of Tables into one
' BulkOdbcTableAction that receives this action as its owner. Invoke checks Tables and creates the
' schema, then runs those sub-actions either one after another through the engine or all at once
' with Parallel.ForEach.
Imports ValmeZo
Imports Sydadex.Sql

<SDL("BULK SQL SERVER")>
<Category("Bulk")>
Public Class BulkSqlServerDatabaseAction
    Inherits EngineAction
    Implements IBulkAction

    Public Property CleanMode As CleanTableMode = CleanTableMode.None
    Public Property DataSource As DatasourceSqlServer
    Public Property Dialect As SqlDialect = SqlDialect.Sql
    Public Property CommandTimeout As Integer = 30

    Public Property TargetSchema As String = "sql"
    Public Property SkipEmptyTables As Boolean = False
    Public Property CreateIfNotExists As Boolean = True

    Public Property Tables As IEnumerable(Of String)


    Public Property ParallelExecution As Boolean = False
    Public Overrides Sub Invoke(engine As EngineContext)
        If Me.Tables Is Nothing Then
            Throw New SydadexException(Language.Literals.TablesToLoadNotSpecified)
        End If
        engine.Connection.CreateSchemaIfNotExist(Me.TargetSchema, engine)

        '' Comprueba la paralelizacion
        If ParallelExecution Then
            Logger.WriteLine("Inicia la ejecución en paralelo de # bulks.".ReplaceNumeral(CStr(Me.SubActions().Count())))
            ' Each parallel sub-action gets a fresh EngineContext that carries only the shared
            ' Connection, not the rest of the caller's context.
            Parallel.ForEach(Me.SubActions(), Sub(subact) subact.Execute(New EngineContext With {.Connection = engine.Connection}))
            Logger.WriteLine("Finaliza la ejecución en paralelo.")
            Exit Sub
        End If

        '' En serie
        For Each subaction In Me.SubActions()
            engine.Execute(subaction)
        Next
    End Sub
#Region "IBULKACTION"
    Property Parameters As IEnumerable(Of ISydadexConsulta) Implements IBulkAction.Parameters
    ReadOnly Property SourceConnection As IDataSource Implements IBulkAction.SourceConnection
        Get
            Return Me.DataSource
        End Get
    End Property
#End Region

    Protected Overrides Iterator Function CreateActions() As IEnumerable(Of EngineAction)
        For Each tabla In Me.Tables
            Dim table As String
            ' A query entry is named after the alias of its first table. A plain name keeps only
            ' its last dotted segment, so "db.dbo.Customers" yields "Customers" before it is
            ' placed under TargetSchema.
            If tabla.IsValidSelect() Then '' ¿Devuelve un juego de resultados?
                table = tabla.ParseSingleSelect(Nothing).FirstTableAliasName
            Else
                table = tabla.DividePorPuntosConsiderandoCorchetes().Last()
            End If
            Dim targetBulkTable = $"{Me.TargetSchema}.{table.EncorchetaSiToca()}"
            Yield New BulkOdbcTableAction(Me, tabla, targetBulkTable)
        Next
    End Function

End Class
