''' <summary>
''' Wraps one expression as "NOT expr" and always sets UseNot to true. The select-all check goes to
''' the wrapped operand, so negation does not change whether it counts as select-all. Assigning
''' Operator throws.
''' </summary>
Friend Class NegationPredicate
	Inherits Predicate
	Private ReadOnly Cadenas As ListValue
	Sub New(Left As Expression)
		MyBase.New(True)
		LeftExpression = Left
	End Sub

	Friend Overrides Function EsSelectAll(config As Config) As Boolean
		Return LeftExpression.EsSelectAll(config)
	End Function

	Public Overrides Function ExpressionCode(config As Config) As String
		Return $"NOT {LeftExpression.Code(config)}"
	End Function

	Public Overrides Property [Operator] As OperatorType
		Get
			Return String.Empty
		End Get
		Set(value As OperatorType)
			Throw New NotImplementedException
		End Set
	End Property
End Class
