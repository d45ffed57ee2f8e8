Class VariableAssignment
	Inherits ScriptNode
	Implements ISqlVariable


	Private ReadOnly Name As VariableName
	Public Property Expression As IExpression Implements ISqlVariable.Expression
	''' <summary>
	''' The name exposed through ISqlVariable, which ToExpressionDictionary uses as its key.
	''' </summary>
	Private Property NameSinCorchetes As String Implements ISqlVariable.Name
	Public Property DataType As String Implements ISqlVariable.DataType

	Friend Overrides Function Code(config As Config) As SqlString
		' Renders as name=expr with no spaces. Expression must be a ScriptNode.
		Return $"{ DirectCast(Name, SimpleName).Code(config) }={ DirectCast(Expression, ScriptNode).Code(config) }"
	End Function

End Class
