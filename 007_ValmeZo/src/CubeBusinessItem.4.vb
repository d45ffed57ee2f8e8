<JsonNamingCamelCasePolicy>
Public Interface ChatThreadPublic
	Property ThreadId As String
	Property AssistantGuid As String
	ReadOnly Property History As IEnumerable(Of ChatMessagePublic)
End Interface

''' <summary>
''' Selects the generator used by GenerateClientCode.
''' </summary>
Public Enum GeneratorLanguages
	VisualBasic
	TypeScript
End Enum
