
''' <summary>
''' Models a THAT predicate, which matches one left-hand expression, or a list of them, against rows
''' of a subquery that has its own filter, top and order. In native syntax it prints as left THAT
''' (subquery). In SQL mode it becomes an EXISTS test against a WITH item built by GetWithItem. That
''' item selects the left expressions, aliased col1, col2 and so on, from the outer statement's FROM
''' clause and filters them by the subquery predicate. Each left expression is then compared for
''' equality with its matching alias.
''' </summary>
Friend Class ThatPredicate
    Inherits Predicate
    Private ReadOnly ThatSubquery As ThatSubQuery
    Private ReadOnly Columns As New ColumnList

    Sub New(expr As Expression, negacion As Boolean, thatSubquery As ThatSubQuery)
        MyBase.New(negacion)
        Me.LeftExpression = expr
        Me.ThatSubquery = thatSubquery

        ' Aliases are numbered from 1 in the order of Expressions, so (a, b) gives col1 and col2.
        ' ExpressionCode pairs them by the same position through ElementAt.
        Dim i = 0
        For Each expr In Me.Expressions
            i += 1
            Me.Columns.Add(New Column(expr, New ColumnAlias($"col{i}")))
        Next
    End Sub

    Public ReadOnly Property Predicate As IExpression
        Get
            Return Me.ThatSubquery?.Predicate
        End Get
    End Property


    Protected Overrides Function GetWithItem() As WithItem
        Dim Subconsulta As New SelectStm
        Subconsulta.ColumnsClause = New ColumnsClause(Me.Columns)
        Subconsulta.ColumnsClause.Padre = Subconsulta
        Subconsulta.ColumnsClause.Top = Me.ThatSubquery.Top
        ' The WITH item reuses the FROM clause of the statement that contains the predicate.
        Subconsulta.FromClause = Me.SelectStm.FromClause
        Subconsulta.WhereClause = New WhereClause(Me.ThatSubquery.Predicate)
        ' Each ORDER BY expression becomes an extra column aliased o plus its zero-based index
        ' (o0, o1...). The new order items sort by that alias.
        If Me.ThatSubquery.OrderBy IsNot Nothing Then
            Subconsulta.OrderBy = New OrderByList
            Subconsulta.OrderBy.Padre = Subconsulta
            For Each orderItem In Me.ThatSubquery.OrderBy.Items
                Dim alias1 = New ColumnAlias("o" & Me.ThatSubquery.OrderBy.Items.IndexOf(orderItem))
                Subconsulta.ActualColumnsClause.ColumnList.Items.Add(New Column(orderItem.Expression, alias1))
                Dim expressionAlias = New ExpressionUnary(New IdentifierValue(alias1.Name))
                Dim orderItem2 = New OrderItem(expressionAlias, orderItem.SortDir)
                Subconsulta.OrderBy.Items.Add(orderItem2)
                orderItem2.Padre = Subconsulta.OrderBy
            Next
        End If

        Return New WithItem(Me.SubqueryName, New UnionStatement(Subconsulta))
    End Function


    Public Overrides Function ExpressionCode(config As Config) As String
        Dim unario = If(Me.UseNot, "NOT ", "")
        If config.IsSql Then
            Dim nombre = Me.WithItem.Nombre

            ' For the left list (a, b) and a WITH item named W, this yields a=W.col1 AND b=W.col2.
            Dim parametros = Me.Expressions.Count.Range(0) _
                .Select(Function(i) New With {i, .expr = Me.Expressions.ElementAt(i)}) _
                .Select(Function(a) New With {a, .name = Me.Columns.ElementAt(a.i).Alias.EncorchetaAliasSiToca(config.Dialect)}) _
                .Select(Function(a) $"{a.a.expr.Code(config)}={nombre}.{a.name}") _
                .JoinAND

            Return $"{unario}EXISTS (SELECT 1 FROM {nombre} WHERE {parametros})"
        Else

            Return $"{Me.LeftExpression.Code(config)} THAT {unario}({Me.ThatSubquery.Code(config)})"

        End If

    End Function

    ''' <summary>
    ''' A unary expression wrapping a list value yields that list's items. Any other left side
    ''' yields a one-element sequence holding LeftExpression itself.
    ''' </summary>
    Private ReadOnly Property Expressions As IEnumerable(Of Expression)
        Get
            Dim unario = TryCast(Me.LeftExpression, ExpressionUnary)
            Dim lista = If(unario Is Nothing, Nothing, TryCast(unario.Content, ExpressionListValue)?.Items)
            Return If(lista?.Items, {Me.LeftExpression})
        End Get
    End Property

    Public Overrides Property [Operator] As OperatorType
        Get
            Return If(Me.UseNot, OperatorType.NotThat, OperatorType.That)
        End Get
        Set(value As OperatorType)
            Throw New NotImplementedException
        End Set
    End Property

End Class
