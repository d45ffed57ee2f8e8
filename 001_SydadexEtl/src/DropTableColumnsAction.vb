' Drops a set of table columns by wrapping each column in its own DropTableColumnAction and
' running those child actions one after another on the engine.
Imports ValmeZo
Imports ValmeZo.Language

Public Class DropTableColumnsAction
	Inherits EngineAction
	Private ReadOnly Columns As IEnumerable(Of ColumnInfo)

	Public Sub New(columns As IEnumerable(Of ColumnInfo))
		Me.Columns = columns
	End Sub

	Public Overrides Sub Invoke(engine As EngineContext)
		For Each a In SubActions()
			engine.Execute(a)
		Next
	End Sub

	Protected Overrides Function CreateActions() As IEnumerable(Of EngineAction)
		Return Columns.Select(Function(column) New DropTableColumnAction(column))
	End Function
	Public Overrides Function ToString() As String
		' The description reports how many child drop actions were created.
		Return String.Format(Literals.DeleteParameterColumns, SubActions().Count)
	End Function
End Class
