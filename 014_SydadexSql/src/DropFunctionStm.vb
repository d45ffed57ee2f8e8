' Generates DROP FUNCTION text in one of two forms chosen by config.IsSql. The IsSql form may
' first emit a separate USE for the function's database and guards the drop with an
' INFORMATION_SCHEMA.ROUTINES lookup on schema and name. Other dialects use DROP FUNCTION IF
' EXISTS with the fully rendered name.
Imports System.Text

Friend Class DropFunctionStm
	Inherits SqlStm
	Sub New(name As FunctionName, modifier As CreateModifiers)
		MyBase.New(InstructionType.DropFunction, name)
		Me.FunctionName = name
		Me.IfExists = modifier = CreateModifiers.IfExists
	End Sub
	Private ReadOnly IfExists As Boolean
	Private ReadOnly FunctionName As FunctionName

	Friend Overrides Iterator Function Codes(config As Config) As IEnumerable(Of SqlString)
		Dim sql = "DROP FUNCTION {0};"
		If config.IsSql AndAlso FunctionName.TieneDatabase Then
			Yield "USE " & FunctionName.DatabaseName
		End If


		If config.IsSql Then
			Dim sqlBuilder As New StringBuilder
			If Me.IfExists Then
				sqlBuilder.Append("IF EXISTS (SELECT 1 FROM INFORMATION_SCHEMA.ROUTINES WHERE ")
				If FunctionName.HasSchema Then
					sqlBuilder.Append($"ROUTINE_SCHEMA='{FunctionName.Schema}' AND ")
				End If
				sqlBuilder.AppendLine($"ROUTINE_NAME='{FunctionName.Name}' AND ROUTINE_TYPE='FUNCTION')")
			End If
			' This uses SchemaAndName rather than the full name, leaving the database to the
			' preceding USE.
			sqlBuilder.AppendLine(String.Format(sql, FunctionName.SchemaAndName))
			Yield sqlBuilder.ToString
		Else
			If Me.IfExists Then sql = "DROP FUNCTION IF EXISTS {0}"
			Yield String.Format(sql, FunctionName.Code(config))
		End If
	End Function
End Class
