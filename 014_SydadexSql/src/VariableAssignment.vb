''' <summary>
''' Holds one name=expression pair and exposes it through ISqlVariable. Code casts both parts to
''' concrete node types and joins them with "=" and no spaces.
''' </summary>
Class VariableAssignment
	Inherits ScriptNode
	Implements ISqlVariable


	Private ReadOnly Name As VariableName
	Public Property Expression As IExpression Implements ISqlVariable.Expression
	Private Property NameSinCorchetes As String Implements ISqlVariable.Name
	Public Property DataType As String Implements ISqlVariable.DataType

	''' <summary>
	''' name = expression, as the parser reads it.
	''' </summary>
	Sub New(name As VariableName, expression As Expression)
		Me.Name = name
		Me.Expression = expression
		' The interface name is stored without brackets; a null name leaves it Nothing.
		Me.NameSinCorchetes = name?.Name.SinCorchetes
	End Sub

	Friend Overrides Function Code(config As Config) As SqlString
		Return $"{ DirectCast(Name, SimpleName).Code(config) }={ DirectCast(Expression, ScriptNode).Code(config) }"
	End Function

End Class
