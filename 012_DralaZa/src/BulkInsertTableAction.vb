' Copies the rows of a query from one data source into a SQL Server table with SqlBulkCopy, after
' optionally dropping, truncating or emptying that table. The query text comes from transpiling
' Data, and the source is read twice. The first read takes only the schema and builds a CREATE
' TABLE script from it. The second read streams the rows to the target.
#Region " Imports "

Imports System.Data.Common
Imports ValmeZo
Imports Sydadex.Sql

#End Region

Public Class BulkInsertTableAction
	Inherits EngineAction
	Public Property Connection As IDataSource
	Public Property Source As IDataSource
	Public Property Data As ISydadexConsulta
	Public Property TruncateOnStart As Boolean
	Public Property DeleteOnStart As Boolean
	Public Property DropIfExists As Boolean
	Public Property CreateIfNotExists As Boolean
	Public Property TargetTable As IIdentifier
	Public Overrides Sub Invoke(engine As EngineContext)
		Dim cnn As IDataSource = Connection.ActualDatasource
		Dim scn As IDataSource = Source.ActualDatasource
		' Only one of these runs, checked in the order drop, truncate, delete.
		If DropIfExists Then
			ExecuteNonQuery(cnn, $"DROP TABLE IF EXISTS {TargetTable.FullName}", engine)
		ElseIf TruncateOnStart Then
			ExecuteNonQuery(cnn, $"TRUNCATE TABLE {TargetTable.FullName}", engine)
		ElseIf DeleteOnStart Then
			ExecuteNonQuery(cnn, $"DELETE FROM {TargetTable.FullName}", engine)
		End If
		' Data must also be an IInstruccion, and Single throws unless the transpile yields exactly
		' one statement.
		Dim sql As String = DirectCast(Data, IInstruccion).Transpile(Nothing).Single
		Using src As DbConnection = scn.CreateDbConnection
			Using cmd As DbCommand = src.CreateDbCommand(sql)
				Using reader As DbDataReader = cmd.ExecuteReader(CommandBehavior.SchemaOnly)
					' The script is built from the schema-only reader even when CreateIfNotExists
					' is False.
					Dim createTableScript As String = CreateTableBuilder.GetCreateTableWithCollation(reader, TargetTable)
					If CreateIfNotExists Then
						ExecuteNonQuery(cnn, createTableScript, engine)
					End If
				End Using
			End Using
			Using cmd As DbCommand = src.CreateDbCommand(sql)
				Using reader As DbDataReader = cmd.ExecuteReader
					' A BulkCopyTimeout of zero lets the copy run with no time limit.
					Dim bulkCopy As New SqlClient.SqlBulkCopy(cnn.ActualConnectionString, SqlClient.SqlBulkCopyOptions.Default)
					bulkCopy.BulkCopyTimeout = 0
					For Each column As ISydadexColumn In Data.Columns
						' Each column is mapped to a target column with the same alias, so every
						' alias must exist in the target table.
						bulkCopy.ColumnMappings.Add(column.Alias, column.Alias)
					Next
					bulkCopy.DestinationTableName = TargetTable.FullName
					bulkCopy.WriteToServer(reader)
				End Using
			End Using
		End Using
		Logger.WriteLine(String.Format(Language.Literals.PerformedBulkInsertOnParameter, TargetTable.FullName))
	End Sub
End Class
