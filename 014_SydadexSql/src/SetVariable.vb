''' <summary>
''' Renders SET statements. SetVariable writes SET name=expression from an assignment, and
''' SetVariableOnOff writes SET name with an optional trailing word. Both register as
''' InstructionType.SetVariable and add a semicolon only when the config targets SQL.
''' </summary>
Class SetVariable
	Inherits SqlStm
	Private ReadOnly VariableAssignment As VariableAssignment
	Sub New(var As VariableAssignment)
		MyBase.New(InstructionType.SetVariable)
		Me.VariableAssignment = var
	End Sub
	Friend Overrides Function SqlCode(config As Config) As SqlString
		Dim cad As String = $"SET {VariableAssignment.Code(config)}"
		Return cad & If(config.IsSql, ";", String.Empty)
	End Function
End Class

Class SetVariableOnOff
	Inherits SqlStm
	Private ReadOnly VariableIdentifier As VariableName
	Private ReadOnly OnOff As String
	Sub New(var As VariableName, s As String)
		MyBase.New(InstructionType.SetVariable)
		Me.VariableIdentifier = var
		Me.OnOff = s
	End Sub
	Friend Overrides Function SqlCode(config As Config) As SqlString
		Dim cad As String
		If OnOff Is Nothing Then
			cad = $"SET {VariableIdentifier.Code(config)}"
		Else
			cad = $"SET {VariableIdentifier.Code(config)} {OnOff}"
		End If
		Return cad & If(config.IsSql, ";", String.Empty)
	End Function

End Class
