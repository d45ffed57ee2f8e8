''' <summary>
''' Writes an instruction as its ScriptNode text with trailing whitespace trimmed, or Nothing.
''' </summary>
Friend Class InstruccionSerializer
  Inherits CustomSerializer(Of IInstruccion)
  Sub New(ByVal item As IInstruccion)
    MyBase.New(item)
  End Sub

  Public Overrides Function Serialize() As String
    Return Item.TryCast(Of ScriptNode)()?.ToString().TrimEnd()
  End Function
End Class
