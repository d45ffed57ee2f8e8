''' <summary>
''' Base of every expression node. By default a node is not constant and not aggregate, has no
''' column, variable or window, evaluates to Undefined.Value and returns itself as Value.
''' IEvaluable.Evaluate forwards to the overridable Evaluate, and ExecuteQuerty offers evaluation
''' through the database.
''' </summary>
<NoSerialize()>
Public MustInherit Class br
    Inherits Deserializable
    Implements IEvaluable

    Friend MustOverride Function Subexpresiones() As IEnumerable(Of Expression)

    Public Overridable Function Value() As Object
        Return Me
    End Function

    Friend Overridable Function VariableEn(ByVal config As Config) As ISqlVariable
        Return Nothing
    End Function

    Friend Overridable Function EsSelectAll(config As Config) As Boolean
        Dim exList = ExpressionList(config)
        ' Select-all holds when any listed expression is select-all; nodes without an
        ' ExpressionList give False.
        Return exList IsNot Nothing AndAlso exList.Any(Function(e) e.IsSelectAll)
    End Function

    Friend Overridable Function ExpressionList(config As Config) As IEnumerable(Of IExpression)
        Return Nothing
    End Function

    Public Overridable ReadOnly Property IsAggregate As Boolean
        Get
            Return False
        End Get
    End Property

    Friend Overridable ReadOnly Property WindowArgument As WindowArgument
        Get
            Return Nothing
        End Get
    End Property

    Friend Function ForEachClause() As ForEachClause
        If WindowArgument Is Nothing Then
            Return Nothing
        End If

        Return WindowArgument.ForEach
    End Function

    Public Overridable Function EsConstante() As Boolean
        Return False
    End Function

    Friend Overridable Function Campo() As ITableColumn
        Return Nothing
    End Function

    Friend Overridable Function Evaluate(config As Config) As Object
        Return Undefined.Value
    End Function

    Private Function IEvaluable_Evaluate(config As Config) As Object Implements IEvaluable.Evaluate
        Return Evaluate(config)
    End Function

    Friend Function ExecuteQuerty(config As Config) As Object
        ' Without an ExecuteQueryAction nothing can run, so the result stays Undefined.
        If config.ExecuteQueryAction Is Nothing Then Return Undefined.Value
        Dim sql = Code(config)
        ' The node's code becomes a one-column query, so 1+1 becomes SELECT 1+1;, and a DataTable
        ' result is reduced to its first cell.
        Dim cq = String.Format("SELECT {0};", sql).ParseSingleSelect(Nothing)
        Dim dt = config.EvaluateQuery(cq)
        If TypeOf dt Is DataTable Then
            Return CType(dt, DataTable).FirstCellOrDefault
        Else
            Return dt
        End If
    End Function

    Public Overridable Function IsResultAggregable() As Boolean
        Return True
    End Function

End Class
