' Drops a table's constraints by creating one DropTableConstraintAction per constraint, each bound
' to the same table identifier, and then executing them together on the engine.
Imports ValmeZo
Imports ValmeZo.Language
Imports Sydadex.Sql

Public Class DropTableConstraintsAction
	Inherits EngineAction
	Private ReadOnly Table As IIdentifier
	Private ReadOnly Constraints As IEnumerable(Of ConstraintInfo)

	''' <summary>
	''' This overload takes a table statement and uses only its main identifier.
	''' </summary>
	Public Sub New(table As TableStatementInfo, fks As IEnumerable(Of ConstraintInfo))
		Me.New(table.MainIdentifier, fks)
	End Sub
	Public Sub New(table As IIdentifier, fks As IEnumerable(Of ConstraintInfo))
		Me.Table = table
		Me.Constraints = fks
	End Sub


	Public Overrides Sub Invoke(engine As EngineContext)
		SubActions.Execute(engine)
	End Sub

	Protected Overrides Function CreateActions() As IEnumerable(Of EngineAction)
		Return Constraints.Select(Function(fk) New DropTableConstraintAction(Table, fk)).ToList
	End Function
	Public Overrides Function ToString() As String
		Return String.Format(Literals.DeleteParameterRelationships, SubActions().Count)
	End Function
End Class
