' Copies one source table or query into a SQL Server target table. The steps are: clean the
' target, optionally skip an empty source, open a reader, optionally create the target from the
' reader's schema, bulk-copy the rows, and log the count. The options come from the owning
' IBulkAction, such as the timeout, clean mode and parameters.
Imports System.Data.Common
Imports ValmeZo
Imports Sydadex.Sql

Public Class BulkOdbcTableAction
	Inherits EngineAction
	Public Property Dialect As SqlDialect = SqlDialect.Default
	Public Property TargetConnection As IDataSource
	Private ReadOnly SourceConnection As IDataSource
	Private ReadOnly TargetTableName As String
	Friend ReadOnly SourceTableName As String
	Public Sub New(db As IBulkAction, sourceTableName As String, targetTableName As String)
		' This overload takes the source connection from the owning bulk action.
		Me.New(db, db.SourceConnection, sourceTableName, targetTableName)
	End Sub
	Private ReadOnly Property BulkAction As IBulkAction
	Public Sub New(db As IBulkAction, sourceConnection As IDataSource, sourceTableName As String, targetTableName As String)
		MyBase.New()
		Me.BulkAction = db
		Me.SourceConnection = sourceConnection
		Me.SourceTableName = sourceTableName
		Me.TargetTableName = targetTableName
	End Sub
	Public Overrides Sub Invoke(engine As EngineContext)
		Dim targetConnection As IDataSource = Me.TargetConnection.IfIsNull(engine.Connection)
		Dim queries As StringDictionary(Of Object) = targetConnection.QueriesToDictionary(Me.BulkAction.Parameters)
		' Cleaning happens before the empty-source check, so a skipped table is still cleaned.
		CleanTableAcion.Execute(Me.TargetTableName, Me.BulkAction.CleanMode, targetConnection, engine)
		If Me.BulkAction.SkipEmptyTables Then
			Dim strSrcTableName As String = Me.SourceTableName.ApplyReplacements(engine)
			' The row count uses the name after engine replacements, and the query below uses the
			' name as stored.
			If Me.SourceConnection.GetRowsCount(strSrcTableName) = 0 Then
				Logger.WriteLine(String.Format(Language.Literals.TheTableParameterBetweenQuotesNotHaveRecordsBulkIsOmited, Me.SourceTableName))
				' The exit comes before any source connection is opened.
				Exit Sub
			End If
		End If
		Using conSrc As DbConnection = Me.SourceConnection.CreateDbConnection
			Dim finalTableName As String
			' A plain table name is wrapped, so "sales.customers" becomes "SELECT * FROM
			' sales.customers". A SELECT runs as written unless there are parameter queries to
			' apply. With parameter queries, the SELECT is deserialized and its variables are
			' filled in for Dialect.
			If Not Me.SourceTableName.IsValidSelect Then
				finalTableName = $"SELECT * FROM {Me.SourceTableName}"
			ElseIf queries.IsNullOrEmpty() Then
				finalTableName = Me.SourceTableName
			Else
				Dim sydadexQuery As ISydadexConsulta = Me.SourceTableName.SydadexDeserialize(Of ISydadexConsulta)
				finalTableName = sydadexQuery.ApplyVariables(queries, Me.Dialect)
				Logger.WriteLine(finalTableName.EnUnaLinea)
			End If
			Using cmd As DbCommand = conSrc.CreateDbCommand(finalTableName)
				' This timeout applies only to the source read, and the bulk copy below has no
				' time limit.
				cmd.CommandTimeout = Me.BulkAction.CommandTimeout
				Using reader As DbDataReader = cmd.ExecuteReader
					If Me.BulkAction.CreateIfNotExists Then
						' The target table is created from the open reader's schema before any row
						' is read.
						Dim createTableAction As New CreateTableIfNotExistsAction(targetConnection, reader, Me.TargetTableName.ToIdentifier)
						engine.Execute(createTableAction)
					End If
					Dim bulkCopy As New SqlClient.SqlBulkCopy(targetConnection.ActualConnectionString, SqlClient.SqlBulkCopyOptions.Default)
					bulkCopy.BulkCopyTimeout = 0
					' Without column mappings, SqlBulkCopy matches source and target columns by
					' position.
					bulkCopy.DestinationTableName = Me.TargetTableName
					bulkCopy.WriteToServer(reader)
					' The number of copied rows is read by reflection from the non-public
					' _rowsCopied field of SqlBulkCopy, so it can be logged.
					Dim rowsCopied = GetType(SqlClient.SqlBulkCopy).GetField("_rowsCopied", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance Or Reflection.BindingFlags.GetField).GetValue(bulkCopy)
					Logger.WriteLine(String.Format(Language.Literals.PerformedBulkInsertonParameterParenthesesParameterReadRecords, Me.TargetTableName, rowsCopied))
				End Using
			End Using
		End Using
	End Sub
	Public Overrides Function ToString() As String
		Return $"Bulk ODBC table ({Me.TargetTableName})"
	End Function
End Class
