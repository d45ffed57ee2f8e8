' Generates DROP PROCEDURE text. Under IsSql it first emits USE for the procedure's database, then
' either a plain drop or a drop guarded by INFORMATION_SCHEMA when IfExists is set. Other dialects
' get DROP PROCEDURE IF EXISTS.
Imports System.Text

Friend Class DropProcedureStm
	Inherits SqlStm

	Sub New(name As ProcedureName, modifier As CreateModifiers)
		MyBase.New(InstructionType.DropProcedure, name)
		ProcName = name
		Me.IfExists = modifier = CreateModifiers.IfExists
	End Sub
	Private ReadOnly IfExists As Boolean
	Private ReadOnly ProcName As ProcedureName

	''' <summary>
	''' Shared helper that picks the routine kind from the identifier's runtime type, so a
	''' FunctionName gives ROUTINE_TYPE='FUNCTION' and any other identifier gives 'PROCEDURE'.
	''' DbPrefix points the catalog lookup at the routine's own database.
	''' </summary>
	Friend Shared Function CodeDropRoutineIfExists(name As Identifier, config As Config) As String
		Dim w As New StringBuilder
		Dim tipo = If(TypeOf name Is FunctionName, "FUNCTION", "PROCEDURE")
		w.Append($"IF EXISTS (SELECT 1 FROM {name.DbPrefix}INFORMATION_SCHEMA.ROUTINES WHERE ")
		If name.HasSchema Then
			w.Append($"ROUTINE_SCHEMA='{name.Schema}' AND ")
		End If
		w.AppendLine($"ROUTINE_NAME='{name.Name}' AND ROUTINE_TYPE='{tipo}')")
		w.Append($"DROP {tipo} {name.SchemaAndName};")
		Return w.ToString
	End Function

	Friend Overrides Iterator Function Codes(config As Config) As IEnumerable(Of SqlString)
		Dim sql = "DROP PROCEDURE {0};"
		If config.IsSql AndAlso ProcName.TieneDatabase Then
			Yield "USE " & ProcName.DatabaseName
		End If

		If config.IsSql Then
			If Me.IfExists Then
				Yield CodeDropRoutineIfExists(Me.ProcName, config)
			Else
				Yield String.Format(sql, ProcName.SchemaAndName)
			End If
		Else
			If Me.IfExists Then sql = "DROP PROCEDURE IF EXISTS {0}"
			Yield String.Format(sql, ProcName.Code(config))
		End If
	End Function
End Class
