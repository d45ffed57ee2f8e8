''' <summary>
''' Converts many kinds of input into an IExpression and writes it back as script text. Most
''' constructors produce SQL text and parse it with ToExpression, so strings, numbers, lists and
''' statements all end as parsed expression nodes. Serialize reduces a wrapping Expression to its
''' interior, then chooses between bare text, an EXPRESSION (...) literal or an EXPRESSION_LIST
''' prefix, asking NeedsExpressionLiteral which parts can stand unwrapped.
''' </summary>
Friend Class ExpressionSerializer
  Inherits CustomSerializer(Of IExpression)
  Implements IDeserializer

  Public Sub New(ByVal obj As Object)
    ' Builds an IExpression(Of T) with T set to the runtime type of obj, so obj must not be
    ' Nothing.
    MyBase.New(CType(GetType(IExpression(Of)).MakeSpecificType(obj.GetType()).CreateFrom(obj, Nothing), IExpression))
  End Sub

  Public Sub New(ByVal item As Expression)
    MyBase.New(item)
  End Sub

  Public Sub New(ByVal item As IExpression)
    MyBase.New(item.ToExpressionPropia())
  End Sub

  Public Sub New(item As br)
    MyBase.New(New ExpressionUnary(item))
    ' The br stays reachable as a child node of the unary wrapper, the same shape the br branch of
    ' ToExpression produces.
    Me.Item.Cast(Of ScriptNode).Nodes.Add(item)
  End Sub

  Public Sub New(item As SelectAll)
    Me.New(CType(New SelectAllValue, br))
  End Sub

  Public Sub New(item As DBNull)
    MyBase.New(ToExpression("NULL"))
  End Sub

  Public Sub New(item As SelectStm)
    MyBase.New(ToExpression(item.CronoSerialize()))
  End Sub

  Public Sub New(item As UnionStatement)
    Me.New(item.SelectStatement())
  End Sub

  Public Sub New(text As String)
    ' The string is serialized as a literal before parsing, whereas a SqlString below is parsed as
    ' raw SQL text.
    MyBase.New(ToExpression(text.CronoSerialize()))
  End Sub

  Public Sub New(text As SqlString)
    MyBase.New(ToExpression(text.ToString))
  End Sub

  Public Sub New(text As StringValue)
    MyBase.New(ToExpression(text.Cadena.CronoSerialize()))
  End Sub

  Public Sub New(value As ValueType)
    MyBase.New(ToExpression(value))
  End Sub

  Public Sub New(item As IEnumerable(Of Integer))
    MyBase.New(ToExpression(item.CronoSerialize()))
  End Sub

  Public Sub New(item As IEnumerable(Of Double))
    MyBase.New(ToExpression(item.CronoSerialize()))
  End Sub

  Public Sub New(item As IEnumerable(Of String))
    MyBase.New(ToExpression(item.CronoSerialize()))
  End Sub

  Public Shared Function ToExpression(num As ValueType) As IExpression
    Dim expr As IExpression = CronoConvert.ToExpression(Of Object)(num)
    Return expr
  End Function

  Public Shared Function ToExpression(sql As String) As IExpression
    ' First attempt: parse the text wrapped as EXPRESSION (sql); on success the node is rebuilt as
    ' an Expression and its interior is returned.
    Dim node As ScriptNode = String.Format("EXPRESSION ({0})", sql).TryCronoDeserialize(Of Expression)()
    If node IsNot Nothing Then
      Return CType(GetType(Expression).CreateFrom(node, Nothing), Expression).ExpressionInterior
    End If
    ' Otherwise the bare text is parsed as any script node; Expression nodes come back unchanged
    ' and br nodes are wrapped in an ExpressionUnary that also holds them as a child.
    node = sql.TryCronoDeserializeNode(Of ScriptNode)()
    If node Is Nothing Then Return String.Format("EXPRESSION ({0})", sql).TryCronoDeserialize(Of Expression)()
    If TypeOf node Is Expression Then Return CType(node, IExpression)
    If TypeOf node Is br Then
      Dim expr As br = node.Cast(Of br)()
      node = New ExpressionUnary(expr)
      node.Nodes.Add(expr)
      Return CType(node, IExpression)
    End If
    Return New ExpressionUnary(CType(node, br))
  End Function

  Public Overrides Function Serialize() As String
    If TypeOf Me.Item Is Expression Then
      ' Item is replaced by its interior here, so a later Deserialize returns the unwrapped
      ' expression.
      Me.Item = Me.Item.Cast(Of Expression)().ExpressionInterior
    End If
    Dim sql As String = Me.Item.RenreVo()
    If Me.Item.IsNull Then Return sql.ToUpper()
    If Me.Item.IsStatementList() Then Return sql.Entreparentesis()
    If Me.Item.IsValueList Then
      If DirectCast(Me.Item.ToExpressionPropia().Cast(Of Expression)().ExpressionUnaryContent, ListValue _
      ).Items.Any(Function(e) TypeOf e Is IExpression AndAlso Me.NeedsExpressionLiteral(e.Cast(Of IExpression)())) Then

        Return $"EXPRESSION_LIST {sql}"
      Else
        Return sql
      End If

    ElseIf Not Me.NeedsExpressionLiteral() Then
      Return sql
    ElseIf sql.StartsWith("{") And sql.EndsWith("}") Then
      Return sql
    Else
      Return $"EXPRESSION ({sql})"
    End If
  End Function

  Private Function NeedsExpressionLiteral() As Boolean
    Return Me.NeedsExpressionLiteral(Me.Item)
  End Function

  Private Function NeedsExpressionLiteral(expr As IExpression) As Boolean
    If expr.IsConstant() Then
      Return False
    ElseIf expr.IsStringInterpolation() Then
      Return False
    ElseIf expr.IsVariableAssignmentList() Then
      Return False
    ElseIf expr.IsStatementList() Then
      Return False
    ElseIf expr.IsSelectStm() Then
      Return False
    ElseIf expr.IsRowsValue() Then
      Return False
    ElseIf expr.IsVariableName() Then
      ' A variable name needs the literal only when its text lacks a leading @: at top level
      ' @total stays bare, while total becomes EXPRESSION (total).
      Return Not expr.RenreVo().StartsWith("@")
    ElseIf expr.IsRowsValue() Then
      Return False
    ElseIf expr.IsNull() Then
      Return False
    ElseIf expr.IsSelectAll() Then
      Return False
    ElseIf expr.IsGenericObject() Then
      Return False
    ElseIf expr.IsDatasource() Then
      Return False
    ElseIf expr.IsUri() Then
      Return False
    ElseIf expr.IsFileLiteral() Then
      Return False
    ElseIf expr.IsDirectoryInfo() Then
      Return False
    Else
      Return True
    End If
  End Function

  Public Function Deserialize() As Object Implements IDeserializer.Deserialize
    Return Me.Item
  End Function

End Class
