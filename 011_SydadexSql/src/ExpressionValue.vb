''' <summary>
''' Wraps an Expression as a Value, passing evaluation, subexpressions, aggregability and column
''' lookup on to the wrapped expression, and decides how its generated code is bracketed. Code first
''' asks EsRealSearchValue whether the expression is a condition that must be turned into a value;
''' in SQL it then becomes CASE WHEN ... THEN 1 ELSE 0 END. Otherwise the tree walks in EsPredicate
''' and IsFullColumn decide whether the parentheses can be left out. These walks go down through
''' single-child nodes or up through Padre, so the script tree must be fully linked before Code is
''' called.
''' </summary>
Friend Class ExpressionValue
	Inherits Value

	Public Sub New(expr As Expression)
		Expression = expr
	End Sub

	''' <summary>
	''' For the values that set their expression themselves.
	''' </summary>
	Protected Sub New()
	End Sub


	Public Expression As Expression
	Public Overrides ReadOnly Property IsAggregate As Boolean
		Get
			' Null-propagates through a missing expression or a missing unary interior, and
			' ByDefaultFalse turns the resulting Nothing into False.
			Return (Expression?.UnaryExpressionInterior()?.Content.IsAggregate).ByDefaultFalse
		End Get
	End Property

	Friend Overrides Function Campo() As ITableColumn
		Return Expression?.UnaryExpressionInterior()?.Content?.Campo()
	End Function

	''' <summary>
	''' Descends from Me through nodes that have exactly one child. Me itself is skipped, and the
	''' first descendant that is not a Predicate, PredicateList or ExpressionList gives True. A node
	''' with zero or several children gives False first.
	''' </summary>
	Private Function EsFalsaComparacion() As Boolean
		Dim nodo As ScriptNode = Me
		Do
			If nodo IsNot Me And TypeOf nodo IsNot Predicate And TypeOf nodo IsNot PredicateList And TypeOf nodo IsNot ExpressionList Then Return True
			If nodo.Nodes.Count <> 1 Then Return False
			nodo = nodo.Nodes.Single
		Loop
	End Function

	''' <summary>
	''' Uses the same single-child descent, but succeeds only when some node on the chain, including
	''' Me, is a Predicate.
	''' </summary>
	Private Function EsPredicate() As Boolean
		Dim nodo As ScriptNode = Me
		Do
			If TypeOf nodo Is Predicate Then Return True
			If nodo.Nodes.Count <> 1 Then Return False
			nodo = nodo.Nodes.Single
		Loop
	End Function

	''' <summary>
	''' Climbs parents looking for a Column. It stops with False at a ColumnFilterClause, at an
	''' ExpressionUnary with a non-empty sign, or at any non-unary node with more than one child, so
	''' True means the value alone makes up the column.
	''' </summary>
	Private Function IsFullColumn() As Boolean
		Dim nodo As ScriptNode = Me.Padre
		Do
			If nodo Is Nothing Then Return False
			If TypeOf nodo Is Column Then Return True
			If nodo.Nodes.Count > 1 And TypeOf nodo IsNot ExpressionUnary Then Return False
			If TypeOf nodo Is ColumnFilterClause Then Return False
			If TypeOf nodo Is ExpressionUnary AndAlso nodo.Cast(Of ExpressionUnary).Sign <> String.Empty Then Return False
			nodo = nodo.Padre
		Loop
	End Function

	''' <summary>
	''' True for a condition used as a value: it is not a trivially nested non-predicate, it lies
	''' inside a select, and no ancestor is a filter clause, conditional value, join or table
	''' source, or the enclosing select's WHERE, QUALIFY or HAVING.
	''' </summary>
	Public Function EsRealSearchValue() As Boolean
		If Me.EsFalsaComparacion Then Return False
		If Me.SelectStm Is Nothing Then Return False

		Dim nodo As ScriptNode = Me.Padre
		' These clauses are compared by reference below, so only those exact nodes of the super
		' select stop the climb.
		Dim seleccionSuperior = Me.SelectStm.SuperSelect()
		Do While nodo IsNot Nothing
			If TypeOf nodo Is ColumnFilterClause Then Return False
			If TypeOf nodo Is IifValue Then Return False
			If TypeOf nodo Is IfValue Then Return False
			If TypeOf nodo Is CaseValue Then Return False
			If TypeOf nodo Is QueryJoin Then Return False
			If TypeOf nodo Is SelectTable Then Return False
			If nodo Is seleccionSuperior?.WhereStm() Then Return False
			If nodo Is seleccionSuperior?.Qualify Then Return False
			If nodo Is seleccionSuperior?.Having Then Return False
			nodo = nodo.Padre
		Loop
		Return True
	End Function

	Friend Overrides Function Code(config As Config) As SqlString
		Dim codigo = CStr(Me.Expression.Code(config))
		' For example, a > b used as a select column becomes CASE WHEN a > b THEN 1 ELSE 0 END in
		' SQL and (a > b) otherwise.
		If Me.EsRealSearchValue Then
			If config.IsSql Then
				Return StringUtils.Format("CASE WHEN {0} THEN 1 ELSE 0 END", codigo)
			Else
				Return StringUtils.Format("({0})", codigo)
			End If
		ElseIf Me.IsUnary Or Me.EsPredicate Then
			Return codigo
		ElseIf Me.IsFullColumn And config.IsSql Then
			Return codigo
		Else
			Return StringUtils.Format("({0})", codigo)
		End If
	End Function

	Friend Overrides Function Subexpresiones() As IEnumerable(Of Expression)
		Return Me.Expression.Subexpresiones()
	End Function

	Friend Overrides Function Evaluate(config As Config) As Object
		Return Me.Expression.Evaluate(config)
	End Function

	Public Overrides Function IsResultAggregable() As Boolean
		Return Me.Expression.IsResultAggregable()
	End Function
End Class
