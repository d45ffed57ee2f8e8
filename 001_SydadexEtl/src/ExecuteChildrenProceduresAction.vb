' Runs the procedures that a parent procedure calls, starting from a given procedure. Each called
' name is looked up in the parent's project and wrapped in an ExecuteProcedureAction, and the
' actions run in call order.
Imports ValmeZo
Imports ValmeZo.Language
Imports Sydadex.Sql

Public Class ExecuteChildrenProceduresAction
	Inherits EngineAction
	Public Property Procedure As ProcedureStatementInfo
	Public Property ProcedureFrom As ProcedureStatementInfo

	Public Sub New(procedure As ProcedureStatementInfo, procedurefrom As ProcedureStatementInfo)
		Me.Procedure = procedure
		Me.ProcedureFrom = procedurefrom
		' A null parent is rejected here because CreateActions and ToString both use it.
		If procedure Is Nothing Then Throw New CronoException(Literals.TheParentProcedureCannotBeNull)
	End Sub

	Public Overrides Sub Invoke(engine As EngineContext)
		SubActions.Execute(engine)
	End Sub
	Public Overrides Function ToString() As String
		Return Procedure.Name
	End Function
	Protected Overrides Iterator Function CreateActions() As IEnumerable(Of EngineAction)
		' SkipWhile drops the calls before the first one that matches ProcedureFrom, then keeps
		' that call and every call after it; if nothing matches, nothing runs.
		Dim llamadas = Procedure.Llamadas.SkipWhile(Function(p) Not p.EsEquivalente(ProcedureFrom.Name))
		Dim proyecto = Procedure.Project
		For Each procname In llamadas
			Dim sp = proyecto.BuscarProcedimiento(procname)
			' A name that cannot be found stops the run with an exception.
			If sp Is Nothing Then Throw New CronoException(String.Format(Literals.TheProcedureParameterBetweenQuotesHasNotBeenFoundCheckNoErrorInFileWhereIsDefined, procname))
			Dim a = New ExecuteProcedureAction(sp)
			Yield a
		Next
	End Function
End Class
