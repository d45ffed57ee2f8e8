''' <summary>
''' Renders strategy selection as a CASE-like block. Each StrategyCase with a predicate becomes
''' "WHEN predicate THEN strategy", and one without a predicate becomes "ELSE strategy". Either form
''' may end with a materialize clause. StrategyCaseList wraps the cases in parentheses, placing each
''' case on its own indented line.
''' </summary>
Friend Class StrategyCase
	Inherits ScriptNode

	Friend ReadOnly MaterializeInto As Materialize

	Friend ReadOnly Predicate As PredicateList
	Friend ReadOnly StrategyName As StrategyName
	Public Sub New(predicate As PredicateList, strategy As StrategyName, materialize As Materialize)
		Me.Predicate = predicate
		StrategyName = strategy
		MaterializeInto = materialize
	End Sub

	Public ReadOnly Property Strategy() As Strategy
		Get
			Return StrategyName.Strategy
		End Get
	End Property

	''' <summary>
	''' Passing Nothing as the predicate is what makes this case render as the ELSE branch.
	''' </summary>
	Public Sub New(strategy As StrategyName, materialize As Materialize)
		Me.New(Nothing, strategy, materialize)
	End Sub

	Friend Overrides Function Code(config As Config) As SqlString
		Dim into = If(MaterializeInto IsNot Nothing, " " & MaterializeInto.Code(config), "")
		If Predicate Is Nothing Then
			Return String.Format("ELSE {0}{1}", StrategyName.Code(config), into)
		Else
			' EnUnaLinea flattens the predicate so that each WHEN case stays on a single line
			' inside the list.
			Return String.Format("WHEN {0} THEN {1}{2}", Predicate.Code(config).EnUnaLinea, StrategyName.Code(config), into)
		End If
	End Function

End Class

Friend Class StrategyCaseList
	Inherits ScriptNodeList(Of StrategyCase)
	Implements StrategyCondition

	Public Sub New(strategyCase As StrategyCase)
		MyBase.New(strategyCase)
	End Sub

	Friend Overrides Function Code(config As Config) As SqlString
		Dim s As New Text.StringBuilder()
		s.AppendLine("(")
		For Each c In Items
			s.AppendLine(c.Code(config).Tabulado)
		Next
		s.Append(")")
		Return s.ToString
	End Function
End Class
