''' <summary>
''' Writes an enum value as a serialized string: its CodeAttribute when set, otherwise its ToString
''' text.
''' </summary>
Friend Class EnumSerializer
  Inherits CustomSerializer(Of [Enum])

  Public Sub New(ByVal item As [Enum])
    MyBase.New(item)
  End Sub

  Public Overrides Function Serialize() As String
    If Item.CodeAttribute IsNot Nothing Then
      Return CronoSerialize(Of String)(Item.CodeAttribute)
    Else
      Return CronoSerialize(Of String)(Item.ToString())
    End If
  End Function
End Class
