' Runs a stored procedure by sending "EXEC " plus its name through an ExecuteNonQueryAction; for
' example, dbo.Load becomes "EXEC dbo.Load".
Imports ValmeZo

Public Class ExecuteProcedureAction
	Inherits EngineAction
	Public Property ProcedureName As String

	Public Sub New(i As StatementInfo)
		Me.New(i.Name)
	End Sub
	Public Sub New(procedureName As String)
		Me.ProcedureName = procedureName
	End Sub


	Public Overrides Function ToString() As String
		Return ProcedureName
	End Function

	Public Overrides Sub Invoke(engine As EngineContext)
		Dim sql = "EXEC " & ProcedureName
		Call New ExecuteNonQueryAction(sql, Nothing).Execute(engine)
	End Sub
End Class
