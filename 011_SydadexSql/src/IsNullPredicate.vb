''' <summary>
''' Renders "expr IS [NOT] NULL" and evaluates it. An Undefined operand stays Undefined, except when
''' it is a query or a variable holding a query; then the result is UseNot, as if the value were not
''' null. Any other value yields whether it is DBNull, inverted by UseNot.
''' </summary>
Friend Class IsNullPredicate
	Inherits Predicate
	Sub New(Left As Expression, useNot As Boolean)
		MyBase.New(useNot)
		Me.LeftExpression = Left
	End Sub

	Public Overrides Function ExpressionCode(config As Config) As String
		Return $"{LeftExpression.Code(config)} {If(UseNot, "IS NOT", "IS")} NULL"
	End Function

	Public Overrides Property [Operator] As OperatorType
		Get
			Return If(UseNot, OperatorType.IsNotNull, OperatorType.IsNull)
		End Get
		Set(value As OperatorType)
			Throw New NotImplementedException
		End Set
	End Property

	Friend Overrides Function Evaluate(config As Config) As Object
		Dim Escalar As Object = LeftExpression.Evaluate(config)
		If Escalar Is Undefined.Value Then
			If LeftExpression.IsQuery Then
				Return UseNot Xor False
			ElseIf LeftExpression.VariableName IsNot Nothing AndAlso
				config.Dictionary.ItemVariable(LeftExpression.VariableName).IsQuery Then
				Return UseNot Xor False
			Else
				Return Undefined.Value
			End If
		Else
			Return UseNot Xor Escalar Is DBNull.Value
		End If
	End Function
End Class
