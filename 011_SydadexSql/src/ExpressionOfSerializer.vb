''' <summary>
''' Writes a value-or-expression wrapper: its Expression's own serialization when one is set, else
''' its ObjectValue through CronoConvert; ExpressionOfSerializer only fixes the type parameter.
''' </summary>
Friend Class ExpressionOfSerializerBase(Of T As IExpressionOfValue)
  Inherits CustomSerializer(Of T)

  Public Sub New(ByVal item As IExpressionOfValue)
    MyBase.New(item)
  End Sub

  Public Overrides Function Serialize() As String
    If Item.Expression IsNot Nothing Then
      Return Item.Expression?.CronoSerialize()
    Else
      Return CronoConvert.CronoSerialize(Item.ObjectValue)
    End If
  End Function

End Class

Friend Class ExpressionOfSerializer
  Inherits ExpressionOfSerializerBase(Of IExpressionOfValue)

  Public Sub New(ByVal item As IExpressionOfValue)
    MyBase.New(item)
  End Sub

End Class
