' Loads a list of tables or SELECT queries from an ODBC-style connection string into a target
' schema, with one BulkOdbcTableAction for each entry. Invoke checks the list and ensures the
' target schema exists. It then runs the sub-actions one after another through the shared engine,
' or in parallel. Each table action reads its options back through the IBulkAction interface, and
' the source connection is among them.
Imports ValmeZo
Imports Sydadex.Sql

<SDL("BULK ODBC"), Category("Bulk")>
Public Class BulkOdbcDatabaseAction
	Inherits EngineAction
	Implements IBulkAction
	Public Property ConnectionString As String
	Public Property TargetConnection As IDataSource
	Public Property Dialect As SqlDialect = SqlDialect.Default
	Public Property TargetSchema As String = "odbc"
	Public Property CommandTimeout As Integer = 30 Implements IBulkAction.CommandTimeout
	Public Property SkipEmptyTables As Boolean = False Implements IBulkAction.SkipEmptyTables
	Public Property CleanMode As CleanTableMode = CleanTableMode.None Implements IBulkAction.CleanMode
	Public Property CreateIfNotExists As Boolean = True Implements IBulkAction.CreateIfNotExists
	Public Property Tables As IEnumerable(Of String)
	Public Property ParallelExecution As Boolean = False
	Public Overrides Sub Invoke(engine As EngineContext)
		' A null list is rejected, but an empty list runs no sub-actions.
		If Me.Tables Is Nothing Then
			Throw New SydadexException(Language.Literals.TablesToLoadNotSpecified)
		End If
		' The schema is created on the connection chosen by IfIsNull between TargetConnection and
		' the engine's connection.
		TargetConnection.IfIsNull(engine.Connection).CreateSchemaIfNotExist(TargetSchema, engine)
		If ParallelExecution Then
			Logger.WriteLine("Inicia la ejecución en paralelo de # bulks.".ReplaceNumeral(Me.SubActions.Count))
			' In parallel mode each sub-action gets its own EngineContext that carries only the
			' engine's Connection, so no other engine state is shared across threads.
			Parallel.ForEach(Me.SubActions,
				Sub(a)
					Dim aux As New EngineContext With {
						.Connection = engine.Connection
					}
					a.Execute(aux)
				End Sub)
			Logger.WriteLine("Finaliza la ejecución en paralelo.")
		Else
			For Each action In Me.SubActions()
				engine.Execute(action)
			Next
		End If
	End Sub
	Public Property Parameters As IEnumerable(Of ISydadexConsulta) Implements IBulkAction.Parameters
	Public ReadOnly Property SourceConnection As IDataSource Implements IBulkAction.SourceConnection
		Get
			' Each read builds a new DatasourceGeneric from the current ConnectionString.
			Return New DatasourceGeneric With {
				.ConnectionString = Me.ConnectionString
			}
		End Get
	End Property
	Protected Overrides Iterator Function CreateActions() As IEnumerable(Of EngineAction)
		For Each tableName In Me.Tables
			Dim alias_ As String
			' A SELECT entry takes its name from its first table alias. Any other entry takes the
			' last dot-separated part, and dots inside brackets do not split it. For example,
			' "sales.customers" becomes "customers", so the target is "odbc.customers" under the
			' default schema.
			If tableName.IsValidSelect Then
				alias_ = tableName.ParseSingleSelect(Nothing).FirstTableAliasName
			Else
				alias_ = tableName.DividePorPuntosConsiderandoCorchetes().Last
			End If
			Dim correctAlias As String = $"{Me.TargetSchema}.{alias_.EncorchetaSiToca}"
			Yield New BulkOdbcTableAction(Me, tableName, correctAlias) With {
				.Dialect = Me.Dialect,
				.TargetConnection = Me.TargetConnection
			}
		Next
	End Function
End Class
