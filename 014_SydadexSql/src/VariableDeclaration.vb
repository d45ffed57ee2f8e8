''' <summary>
''' Models a variable declaration: an identifier, a data type and an optional initial expression.
''' Code renders name, type and, when present, =expression. DeclareSentence wraps the node's SQL
''' text as DECLARE …;.
''' </summary>
Class VariableDeclaration
	Inherits ScriptNode

	Dim VariableIdentifier As VariableName
	Dim DataType As DataType
	Public Property Expression As IExpression

	Public Property Name As String
		Get
			Return VariableIdentifier.Name
		End Get
		Set(value As String)
			' The name comes only from the identifier; assigning it throws.
			Throw New NotImplementedException()
		End Set
	End Property

	Public Function DeclareSentence() As String
		Return $"DECLARE {Me.SQL};"
	End Function

	Private Property IParameter_DataType As String
		Get
			' Reports the type as its RenreVo rendering, not in the config passed to Code.
			Return DataType.CodeRenreVo
		End Get
		Set(value As String)
			Throw New NotImplementedException()
		End Set
	End Property

	Sub New(var As VariableName, tipo As DataType)
		Me.VariableIdentifier = var
		Me.DataType = tipo
		Me.Expression = Nothing
	End Sub
	Sub New(var As VariableName, tipo As DataType, expr As Expression)
		Me.VariableIdentifier = var
		Me.DataType = tipo
		Me.Expression = expr
	End Sub

	Friend Overrides Function Code(config As Config) As SqlString
		Dim cad As System.String = $"{CType(VariableIdentifier, SimpleName).Code(config)} {DataType.Code(config)}"
		If Expression IsNot Nothing Then
			' The initializer is attached with no spaces around the equals sign.
			cad &= $"="
			cad &= DirectCast(Expression, ScriptNode).Code(config)

		End If

		Return cad

	End Function
End Class
