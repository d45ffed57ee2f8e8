''' <summary>
''' Base class for DML statements used as a procedure body. SentenciasDml gives callers a uniform
''' node list: a block's child nodes, or else the statement itself.
''' </summary>
Friend MustInherit Class DMLStm
	Inherits SqlStm
	Implements IProcedureBody

	Friend Sub New(t As InstructionType)
		MyBase.New(t)
	End Sub
	Friend Sub New(t As InstructionType, mainIdentifier As Identifier)
		MyBase.New(t, mainIdentifier)
	End Sub
	Private Function SentenciasDml() As IEnumerable(Of ScriptNode) Implements IProcedureBody.SentenciasDml
		If TypeOf Me Is BlockStatement Then
			Dim block = DirectCast(Me, BlockStatement)
			If block.Content IsNot Nothing Then Return block.Content.Nodes
			' Reached only when Content is Nothing, so this returns a one-item sequence holding
			' Nothing.
			Return {block.Content}
		Else
			Return {Me}
		End If
	End Function
	Function IdentificadorPrincipal() As String
		If TypeOf Me Is SqlStm Then Return Me.MainIdentifier.FullName
		Return String.Empty
	End Function
End Class
