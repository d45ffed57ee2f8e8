''' <summary>
''' Generates DROP VIEW. Non-IsSql dialects get a single statement with optional IF EXISTS, while
''' IsSql may emit USE for the view's database first.
''' </summary>
Friend Class DropViewStm
	Inherits SqlStm
	Sub New(name As ViewName, modifier As CreateModifiers)
		MyBase.New(InstructionType.DropView, name)
		Me.ViewName = name
		Me.IfExists = modifier = CreateModifiers.IfExists
	End Sub
	Private ReadOnly IfExists As Boolean
	Private ReadOnly ViewName As ViewName

	Friend Overrides Iterator Function Codes(config As Config) As IEnumerable(Of SqlString)
		Dim sql = "DROP VIEW {0};"
		If Not config.IsSql Then
			If Me.IfExists Then sql = "DROP VIEW IF EXISTS {0}"
			Yield String.Format(sql, Me.ViewName.Code(config))
			Exit Function
		End If

		If Me.ViewName.TieneDatabase Then Yield "USE " & Me.ViewName.DatabaseName

		' Reparses the rendered name into an identifier so that SchemaAndName and
		' CodeDropViewIfExists work from its config-rendered form.
		Dim id = Me.ViewName.Code(config).ToString.ToIdentifier
		If Me.IfExists Then
			Yield id.CodeDropViewIfExists(config)
		Else
			Yield String.Format(sql, id.SchemaAndName)
		End If
	End Function
End Class
