''' <summary>
''' Builds and writes a name-to-expression map. Constructors fill the ExpressionDictionary from
''' variable assignments, comparison predicates, a Dictionary whose values go through
''' CronoConvert.CreateExpression, or an existing string dictionary; Serialize writes the entries on
''' one line and Deserialize returns the map.
''' </summary>
Friend Class ExpressionDictionarySerializer
  Inherits CustomSerializer(Of ExpressionDictionary)
  Implements IDeserializer

  Public Sub New(ByVal item As ExpressionDictionary)
    MyBase.New(item)
  End Sub

  Public Sub New(list As VariableAssignmentList)
    MyBase.New(New ExpressionDictionary())
    Me.AddVariables(list)
  End Sub

  Public Sub New(expr As ExpressionUnary)
    MyBase.New(New ExpressionDictionary())
    Dim ct = expr.Content
    If TypeOf ct Is ExpressionListValue Then
      ' Each comparison predicate gives its left side's RenreVo text as key and its right
      ' expression as value; content that is neither a list value nor an assignment list leaves
      ' the map empty.
      For Each p As ComparisonPredicate In ct.TryCast(Of ExpressionListValue)().EmptyIfNull
        Dim key As String = p.LeftExpression.RenreVo()
        Me.Item.Add(key, p.RightExpression)
      Next
    ElseIf TypeOf ct Is VariableAssignmentList Then
      Me.AddVariables(ct.TryCast(Of VariableAssignmentList)())
    End If

  End Sub

  Private Sub AddVariables(list As VariableAssignmentList)
    For Each item As ISqlVariable In list.EmptyIfNull
      Me.Item.Add(item.Name, item.Expression)
    Next
  End Sub

  Public Sub New(dic As Dictionary)
    MyBase.New(New ExpressionDictionary())
    For Each key In dic
      Dim expr As IExpression = CronoConvert.CreateExpression(key.Value)
      Me.Item.Add(key.Key, expr)
    Next
  End Sub

  Public Sub New(dic As StringDictionary(Of IExpression))
    MyBase.New(New ExpressionDictionary(dic))
  End Sub

  Public Overrides Function Serialize() As String
    Dim list1 = From p In Me.Item Where p.Value IsNot Nothing
    ' Entries whose value is Nothing are dropped, and each remaining one is written as key=value
    ' with the key passed through EncorchetaSiToca.
    Dim listSer As List(Of String) = list1.Select(Function(i) $"{ i.Key.EncorchetaSiToca()}={CronoSerialize(Of IExpression)(i.Value)}").ToList()
    Return $"({String.Join(", ", listSer)})".EnUnaLinea()
  End Function

  Public Function Deserialize() As Object Implements IDeserializer.Deserialize
    Return Item
  End Function
End Class
