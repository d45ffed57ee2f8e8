''' <summary>
''' Renders "left [NOT] LIKE right". The format places the left operand first, then the optional
''' "NOT " directly before LIKE, giving for example "name NOT LIKE 'a%'". The operator follows
''' UseNot and cannot be assigned.
''' </summary>
Friend Class LikePredicate
	Inherits Predicate
	Sub New(Left As Expression, useNot As Boolean, Right As Expression)
		MyBase.New(useNot)
		Me.LeftExpression = Left
		Me.RightExpression = Right
	End Sub

	Public Overrides Function ExpressionCode(config As Config) As String
		Return StringUtils.Format(
			"{1} {0}LIKE {2}",
			If(UseNot, "NOT ", ""), CStr(LeftExpression.Code(config)), CStr(RightExpression.Code(config)))
	End Function

	Public Overrides Property [Operator] As OperatorType
		Get
			Return If(UseNot, OperatorType.NotLike, OperatorType.Like)
		End Get
		Set(value As OperatorType)
			Throw New NotImplementedException
		End Set
	End Property
End Class
