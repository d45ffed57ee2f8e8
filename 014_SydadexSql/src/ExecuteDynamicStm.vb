''' <summary>
''' Wraps a string literal as EXECUTE(...), so its rendered contents run as dynamic SQL.
''' </summary>
Friend Class ExecuteDynamicStm
	Inherits DMLStm
	Sub New(literalValue As StringValue)
		MyBase.New(InstructionType.ExecuteDynamic)
		Me.Literal = literalValue
	End Sub

	Private Literal As StringValue

	Friend Overrides Function SqlCode(config As Config) As SqlString
		Return $"EXECUTE({Literal.Code(config)})"
	End Function
End Class
