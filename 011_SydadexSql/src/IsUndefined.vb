''' <summary>
''' In SQL output this falls back to IS [NOT] NULL, and elsewhere it writes IS [NOT] UNDEFINED.
''' Evaluation tests whether the operand evaluates to the Undefined marker, inverted by UseNot.
''' </summary>
Friend Class IsUndefined
	Inherits IsNullPredicate
	Sub New(left As Expression, useNot As Boolean)
		MyBase.New(left, useNot)
	End Sub

	Public Overrides Function ExpressionCode(config As Config) As String
		If config.IsSql Then
			Return MyBase.ExpressionCode(config)
		Else
			Return $"{LeftExpression.Code(config)} {If(UseNot, "IS NOT", "IS")} UNDEFINED"
		End If
	End Function

	Friend Overrides Function Evaluate(config As Config) As Object
		Return UseNot Xor (LeftExpression.Evaluate(config) Is Undefined.Value)
	End Function
End Class
