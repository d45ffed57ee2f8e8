' Builds DROP TABLE. With IfExists, the IsSql dialect keeps the plain statement and prefixes it
' with a check against INFORMATION_SCHEMA.TABLES, limited to base tables in the table's database
' via DbPrefix. Other dialects use DROP TABLE IF EXISTS.
Imports System.Text

Friend Class DropTable
	Inherits SqlStm
	Sub New(t As TableName, modifier As CreateModifiers)
		MyBase.New(InstructionType.DropTable)
		Me.TableName = t
		Me.IfExists = modifier = CreateModifiers.IfExists
	End Sub
	Private ReadOnly IfExists As Boolean
	Private ReadOnly TableName As TableName

	Friend Overrides Function SqlCode(config As Config) As SqlString
		Dim format = "DROP TABLE {0}"
		' IF EXISTS goes into the statement text only outside IsSql, because IsSql handles it with
		' the guard built below.
		If Not config.IsSql And Me.IfExists Then format = "DROP TABLE IF EXISTS {0}"
		Dim sql = String.Format(format, Me.TableName.Code(config))

		If config.IsSql Then
			Dim sqlSB As New StringBuilder
			If Me.IfExists Then
				sqlSB.Append($"IF EXISTS (SELECT 1 FROM {Me.TableName.DbPrefix}INFORMATION_SCHEMA.TABLES WHERE ")
				If Me.TableName.HasSchema Then
					sqlSB.Append($"TABLE_SCHEMA='{Me.TableName.Schema}' AND ")
				End If
				sqlSB.AppendLine($"TABLE_NAME='{Me.TableName.Name}' AND TABLE_TYPE='BASE TABLE')")
			End If
			sqlSB.AppendLine(sql)
			Return sqlSB.ToString
		End If

		Return sql
	End Function
End Class
