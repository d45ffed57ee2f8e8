''' <summary>
''' List of variable declarations, created with its first declaration.
''' </summary>
Class VariableDeclarationList
	Inherits ScriptNodeList(Of VariableDeclaration)
	Sub New(var As VariableDeclaration)
		MyBase.New(var)
	End Sub

End Class
