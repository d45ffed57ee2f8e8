''' <summary>
''' Holds the OrderItem entries of an ORDER BY list. Code joins each item's OrderOverSQL text with
''' commas after "ORDER BY". ClausulaOrderBy is built from each item's Code text, and Campos gathers
''' the table columns read by the item expressions.
''' </summary>
Friend Class OrderByList
    Inherits ScriptNodeList(Of OrderItem)

    Sub New()
    End Sub

    Sub New(item As OrderItem)
        MyBase.New(item)
    End Sub

    Function ClausulaOrderBy(config As Config) As ClausulaOrderBy
        Return New ClausulaOrderBy(Me.Items.Select(Function(o) o.Code(config).SQL))
    End Function

    Friend Overrides Function Code(config As Config) As SqlString
        Dim codigos = Me.Items.Select(Function(i) i.OrderOverSQL(config)).ToList

        Return $"ORDER BY {String.Join(",", codigos)}"
    End Function

    Function Campos() As IEnumerable(Of ITableColumn)
        Return Me.Items.SelectMany(Function(e) e.Expression.Campos)
    End Function

End Class
