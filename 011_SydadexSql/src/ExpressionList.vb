''' <summary>
''' Holds a list of expressions and answers two questions about it: whether any item is a null
''' value, and whether the list is exactly one variable name that the config dictionary declares.
''' </summary>
Friend Class ExpressionList
    Inherits ScriptNodeList(Of Expression)

    Public Sub New()

    End Sub

    Public Sub New(item As Expression)
        MyBase.New(item)
    End Sub


    Public Function TieneNull() As Boolean
        Return Items.Any(Function(i) i.IsNullValue)
    End Function

    Public Function IsSingleVeriable(config As Config)
        If Items.Count = 1 AndAlso config.Dictionary IsNot Nothing Then
            Dim op As IExpression = Items.Single
            If op.IsVariableName AndAlso config.Dictionary.ContainsVariable(op.VariableName) Then
                Return True
            End If
        End If
        Return False
    End Function
End Class
