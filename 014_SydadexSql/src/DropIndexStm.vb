''' <summary>
''' Produces DROP INDEX for an index on a table. The IsSql dialect delegates to
''' TableName.DropIndexCode, passing the rendered index name and the IfExists flag. Other dialects
''' build DROP INDEX [IF EXISTS] index ON table inline.
''' </summary>
Friend Class DropIndexStm
	Inherits SqlStm

	Sub New(name As IndexName, table As TableName, modifier As CreateModifiers)
		MyBase.New(InstructionType.DropIndex)
		Me.IndexName = name
		Me.TableName = table
		Me.IfExists = modifier = CreateModifiers.IfExists
	End Sub
	Private ReadOnly IfExists As Boolean
	Private ReadOnly IndexName As IndexName
	Private ReadOnly TableName As TableName

	Friend Overrides Function SqlCode(config As Config) As SqlString
		Dim nombreIndice = Me.IndexName.Code(config)
		Dim nombreEntidad = Me.TableName.Code(config)
		If config.IsSql Then
			Return Me.TableName.DropIndexCode(CStr(nombreIndice), Me.IfExists, config)
		Else
			If Me.IfExists Then Return $"DROP INDEX IF EXISTS {nombreIndice} ON {nombreEntidad}"
			Return $"DROP INDEX {nombreIndice} ON {nombreEntidad}"
		End If
	End Function
End Class
