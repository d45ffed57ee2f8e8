Friend Class CreateSchema
	Inherits SqlStm
	Public Property IfNotExists As Boolean = False
	Friend DatabaseSchemaName As SchemaName
	Private UserName As UserName
	Public Sub New(databaseSchemaName As SchemaName, Optional propietario As UserName = Nothing)
		MyBase.New(InstructionType.CreateSchema, databaseSchemaName)
		Me.DatabaseSchemaName = databaseSchemaName
		' With no owner given, dbo is used, so AUTHORIZATION is always emitted.
		If propietario Is Nothing Then
			propietario = New UserName("dbo")
		End If
		Me.UserName = propietario
	End Sub
	Public Overrides Function StatementSubtype() As String
		Dim RetVal As String
		If IfNotExists Then
			RetVal = "CREATE SCHEMA IF NOT EXISTS"
		Else
			RetVal = MyBase.StatementSubtype()
		End If
		Return RetVal
	End Function

	Friend Overrides Iterator Function Codes(config As Config) As IEnumerable(Of SqlString)
		If config.IsSql And DatabaseSchemaName.TieneDatabase Then
			' Yielded separately so the schema is created in the named database.
			Yield CType("USE " & DatabaseSchemaName.DatabaseName, SqlString)
		End If
		' Only SQL Server (and Fabric) lack CREATE SCHEMA IF NOT EXISTS and have the default owner dbo; the other
		' SQL dialects (PostgreSQL, DuckDB...) take the clause as it is, and an owner only when one is named.
		Dim transactSql = config.IsSql AndAlso (config.Dialect = SqlDialect.SQLServer OrElse config.Dialect = SqlDialect.Fabric)
		Dim st As New Text.StringBuilder
		st.Append(String.Format("CREATE SCHEMA {1}{0}", DatabaseSchemaName.Code(config), If(IfNotExists And Not transactSql, "IF NOT EXISTS ", "")))
		If UserName IsNot Nothing AndAlso (transactSql OrElse Not config.IsSql OrElse Not UserName.Name.EsEquivalente("dbo")) Then
			st.Append($" AUTHORIZATION {UserName.Code(config)}")
		End If
		If IfNotExists And transactSql Then
			Dim sb2 As New Text.StringBuilder()
			sb2.AppendLine($"IF NOT EXISTS (SELECT 1 FROM INFORMATION_SCHEMA.SCHEMATA WHERE SCHEMA_NAME='{DatabaseSchemaName.Name.Replace("'", "''")}') ")
			' Doubling quotes keeps the statement intact inside the EXECUTE string literal;
			' EXECUTE also meets SQL Server's rule that CREATE SCHEMA stand alone in its batch.
			sb2.AppendLine($"EXECUTE('{st.ToString.Replace("'", "''")}')")
			Yield CType(sb2.ToString, SqlString)
		Else
			Yield CType(st.ToString, SqlString)
		End If
	End Function
End Class
