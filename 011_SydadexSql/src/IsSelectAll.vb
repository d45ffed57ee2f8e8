''' <summary>
''' In SQL output this falls back to IS [NOT] NULL, and elsewhere it writes IS [NOT] SELECT_ALL.
''' Evaluation tests only whether the operand equals the SelectAll marker, inverted by UseNot, with
''' no special Undefined case.
''' </summary>
Friend Class IsSelectAll
	Inherits IsNullPredicate
	Sub New(left As Expression, useNot As Boolean)
		MyBase.New(left, useNot)
	End Sub

	Public Overrides Function ExpressionCode(config As Config) As String
		If config.IsSql Then
			Return MyBase.ExpressionCode(config)
		Else
			Return $"{LeftExpression.Code(config)} {If(UseNot, "IS NOT", "IS")} SELECT_ALL"
		End If
	End Function

	Friend Overrides Function Evaluate(config As Config) As Object
		Dim Escalar As Object = LeftExpression.Evaluate(config)
		Return UseNot Xor (Escalar Is SelectAll.Value)
	End Function
End Class
