''' <summary>
''' Converts script nodes between forms. NodeValue unwraps a node into a runtime value. ToExpression
''' and ToValue move between expression nodes and value nodes. ApplyVariables renders a node as SQL
''' with variables bound.
''' </summary>
Module ExtensionesDeScriptNode

    <System.Runtime.CompilerServices.Extension>
    Friend Function NodeValue(ByVal value As ScriptNode, Optional ByVal config As Config = Nothing) As Object
        If value Is Nothing Then Return Nothing
        If TypeOf value Is ListValue Then Return DirectCast(value, ListValue).CreateList(config)

        If TypeOf value Is GenericObjectValue Then
            ' Deserialization needs a Config, so a default one is made when the caller passed
            ' none; CreateList above receives whatever was passed, which may be Nothing.
            If config Is Nothing Then config = New Config
            Return DirectCast(value, GenericObjectValue).Deserialize(config)
        Else
            ' The checks run in order, so an ExpressionUnary is unwrapped through its Content
            ' before the generic unary-expression case is reached. Any node that matches no case
            ' is returned unchanged.
            If TypeOf value Is ValueNode Then Return DirectCast(value, ValueNode).Value
            If TypeOf value Is GenericObjectStm Then Return DirectCast(value, GenericObjectStm).Value
            If TypeOf value Is ExpressionUnary Then Return NodeValue(value.Cast(Of ExpressionUnary).Content, config)
            If value.IsUnary And TypeOf value Is Expression Then Return NodeValue(value.Nodes.SingleOrDefault) ' singleton
            Return value
        End If
    End Function

    <System.Runtime.CompilerServices.Extension>
    Friend Function ToExpression(ByVal node As ScriptNode) As Expression
        ' Only Expression and ValueNode are accepted: a ValueNode is wrapped in the same
        ' ExpressionUnary that ToValue unwraps, and any other node throws.
        If TypeOf node Is Expression Then Return CType(node, Expression)
        If TypeOf node Is ValueNode Then Return New ExpressionUnary(CType(node, ValueNode))
        Throw New NotImplementedException
    End Function

    <System.Runtime.CompilerServices.Extension>
    Friend Function ToValue(ByVal node As ScriptNode) As ValueNode
        If TypeOf node Is ExpressionUnary Then Return node.Cast(Of ExpressionUnary).Content
        If TypeOf node Is ValueNode Then Return CType(node, ValueNode)
        Throw New NotImplementedException
    End Function

    <System.Runtime.CompilerServices.Extension>
    Friend Function ApplyVariables(ByVal node As ScriptNode, ByVal vars As IEnumerable(Of ISqlVariable), ByVal dialect As SqlDialect) As String
        ' Each call builds its own context for the dialect, so no variable bindings carry over
        ' from one call to the next.
        Dim context As New SharedContext(dialect)
        Dim config As New Config With {.OutputType = CodeType.SQL, .Context = context}
        config.AddVariables(vars)
        Return node.Code(config)
    End Function

End Module
