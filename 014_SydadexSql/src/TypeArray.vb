''' <summary>
''' Node that always renders as the ARRAY keyword, which DataType appends.
''' </summary>
Class TypeArray
	Inherits ScriptNode

	Friend Overrides Function Code(config As Config) As SqlString
		Return "ARRAY"
	End Function
End Class
