' Drops one table column by running that column's DropSql as a non-query in the given engine
' context, with Nothing as the second argument. Its text is the column's name.
Imports ValmeZo

''' <summary>
''' Drops one column from its table.
''' </summary>
Public Class DropTableColumnAction
	Inherits EngineAction
	Public ReadOnly Property Column As ColumnInfo

	Public Sub New(column As ColumnInfo)
		Me.Column = column
	End Sub

	Public Overrides Sub Invoke(engine As EngineContext)
		Call New ExecuteNonQueryAction(Column.DropSql, Nothing).Execute(engine)
	End Sub

	Public Overrides Function ToString() As String
		Return Column.Name
	End Function
End Class
