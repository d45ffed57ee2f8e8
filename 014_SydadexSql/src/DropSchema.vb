' Builds DROP SCHEMA. Without IfExists the drop is unconditional. With IfExists, RenreVo uses DROP
' SCHEMA IF EXISTS, and any other dialect wraps the drop in an INFORMATION_SCHEMA.SCHEMATA
' existence check on the bare schema name.
Imports System.Text

Friend Class DropSchema
	Inherits SqlStm
	Sub New(schema As SchemaName, modifier As CreateModifiers)
		MyBase.New(InstructionType.DropTable)
		Me.SchemaName = schema
		Me.IfExists = modifier = CreateModifiers.IfExists
	End Sub
	Private ReadOnly IfExists As Boolean
	Private ReadOnly SchemaName As SchemaName

	Friend Overrides Function SqlCode(config As Config) As SqlString
		Dim name = Me.SchemaName.Code(config)

		If Not Me.IfExists Then Return $"DROP SCHEMA {name}"
		If config.IsRenreVo Then Return $"DROP SCHEMA IF EXISTS {name}"

		Dim sql As New StringBuilder
		sql.AppendLine($"IF EXISTS (SELECT 1 FROM INFORMATION_SCHEMA.SCHEMATA WHERE SCHEMA_NAME='{Me.SchemaName.Name}')")
		sql.AppendLine($"DROP SCHEMA {name}")
		Return sql.ToString
	End Function
End Class
