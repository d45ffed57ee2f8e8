' Type extensions that return text: a JSON schema through JsonSchema, or a class definition in a
' chosen language through LanguageGenerator.
Imports ValmeZo

Public Module ExtensionesDeType

	''' <summary> Devuelve el esquema JSON del tipo </summary>
	<Runtime.CompilerServices.Extension>
	Public Function JsonSchema(ByVal t As Type) As String
		Dim schema = New JsonSchema(t)
		Return schema.GetSchema()
	End Function

       <Runtime.CompilerServices.Extension>
       Public Function LanguageInterface(ByVal t As Type, ByVal lang As GeneratorLanguages) As String
           Return LanguageGenerator.Create(lang).GetClassDefinition(t)
       End Function

	<Runtime.CompilerServices.Extension>
       Public Function TypeScriptInterface(ByVal t As Type) As String
           ' Shortcut for the TypeScript generator.
           Return LanguageInterface(t, GeneratorLanguages.TypeScript)
	End Function

End Module
