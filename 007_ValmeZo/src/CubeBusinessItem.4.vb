<JsonNamingCamelCasePolicy>
Public Interface ChatThreadPublic
	Property ThreadId As String
	Property AssistantGuid As String
	ReadOnly Property History As IEnumerable(Of ChatMessage) ' ChatMessagePublic exists nowhere: the JSON message itself
End Interface

''' <summary>
''' Selects the generator used by GenerateClientCode.
''' </summary>
Public Enum GeneratorLanguages
	VisualBasic
	TypeScript
End Enum
