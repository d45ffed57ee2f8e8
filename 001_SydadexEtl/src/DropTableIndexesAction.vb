' Drops a table's indexes: each index builds its own drop action for the given table, and the
' resulting actions run together on the engine.
Imports ValmeZo
Imports ValmeZo.Language
Imports Sydadex.Sql

Public Class DropTableIndexesAction
	Inherits EngineAction
	Private ReadOnly Table As IIdentifier
	Private ReadOnly Indexes As IEnumerable(Of IndexInfo)

	Public Sub New(table As TableStatementInfo, indexes As IEnumerable(Of IndexInfo))
		Me.New(table.MainIdentifier, indexes)
	End Sub
	Public Sub New(table As IIdentifier, indexes As IEnumerable(Of IndexInfo))
		Me.Table = table
		Me.Indexes = indexes
	End Sub


	Public Overrides Sub Invoke(engine As EngineContext)
		SubActions.Execute(engine)
	End Sub

	Protected Overrides Function CreateActions() As IEnumerable(Of EngineAction)
		' ToList enumerates the indexes once, so each index's DropAction is called exactly once
		' per CreateActions call.
		Return Indexes.Select(Function(index) index.DropAction(Table)).ToList
	End Function
	Public Overrides Function ToString() As String
		Return String.Format(Literals.DeleteParameterRelationships, SubActions().Count)
	End Function
End Class
