''' <summary>
''' Common contract that turns a wrapped value into its YAML text.
''' </summary>
Public Interface IYamlSerializer
	Function Serialize() As String
End Interface
