''' <summary>
''' Plain data holder for an ICmlElement: a name, string-keyed expression attributes and a sequence
''' of child elements.
''' </summary>
Friend Class CmlElement
  Implements ICmlElement
  Friend Const ItemsLiteral As String = "Items"

  Public Property Name As String Implements ICmlElement.Name
  Public Property Attributes As New StringDictionary(Of IExpression) Implements ICmlElement.Attributes
  Public Property Items As IEnumerable(Of ICmlElement) Implements ICmlElement.Items


End Class
