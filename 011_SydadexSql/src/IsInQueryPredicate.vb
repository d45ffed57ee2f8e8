' Renders an IS IN (subquery) dimensional filter, negated by UseNot, which names no left operand
' in its source form. Under RenreVo it writes "IS IN (...)" literally. Otherwise it becomes an
' EXISTS that equates each dimension column's expression, taken from the subquery's own select,
' with the subquery column of that dimension's name. Like InQueryPredicate, it names the subquery
' by SubqueryName and uses a WITH item or an inline derived table. Subexpresiones builds the
' missing left operand from the same dimensions on first use.
Imports System.Runtime.CompilerServices

Friend Class IsInQueryPredicate
	Inherits Predicate
	Friend ReadOnly UnionStatement As UnionStatement
	Sub New(useNot As Boolean, Union As UnionStatement)
		MyBase.New(useNot)
		Me.UnionStatement = Union
	End Sub

	''' <summary>
	''' Always true, so PredicateList.SqlsWhere includes this predicate in WHERE fragments.
	''' </summary>
	Public Overrides ReadOnly Property IsDimensionalFilter As Boolean
		Get
			Return True
		End Get
	End Property

	Private ReadOnly Property Dimensions As IEnumerable(Of Column)
		Get
			' An absent select gives an empty sequence rather than Nothing, so the condition
			' building below does not fail.
			Return UnionStatement.SelectStatement?.DimensionColumns.EmptyIfNull
		End Get
	End Property

	Public Overrides Function ExpressionCode(config As Config) As String
		Dim SelectSubquery As SelectStm = CType(UnionStatement.Nodes.Single, SelectStm)
		Dim SubqueryColumns = SelectSubquery.Columns
		' No left side is written, because the IS IN form relies on the dimensions implied by the
		' subquery.
		If config.IsRenreVo Then
			Dim NotInRenreVo As String = If(UseNot, "IS NOT", "IS")
			Return $"{NotInRenreVo} IN ({vbNewLine}{SubqueryCode(config).Tabulado.Tabulado}{vbNewLine})"
		Else
			' Dimensions a and b give "a=subquery1.a AND b=subquery1.b", each with its expression
			' code on the left and its encoded name on the right.
			Dim Conditions = Dimensions _
							.Select(Function(d) New With {d, .expr = d.Expression.Code(config)}) _
							.Select(Function(x) New With {.Pair = x, .name = x.d.Name().EncorchetaAliasSiToca(config.Dialect)}) _
							.Select(Function(x) $"{x.Pair.expr}={SubqueryName}.{x.name}").JoinAND
			Dim Exists As String = If(UseNot, "NOT EXISTS", "EXISTS")
			If UseSyntaxWith Then
				Return $"{Exists} (SELECT 1 FROM {SubqueryName} WHERE {Conditions})"
			Else
				' SubqueryCode already indents once here, while the RenreVo branch adds two more
				' levels.
				Return $"{Exists} (SELECT 1 FROM ({SubqueryCode(config)}) {SubqueryName} WHERE {Conditions})"
			End If
		End If
	End Function

	''' <summary>
	''' Same rule as in InQueryPredicate: WITH syntax needs both selects from the database and a
	''' registered Position.
	''' </summary>
	Private ReadOnly Property UseSyntaxWith As Boolean
		Get
			Dim SQ As SelectStm = SelectStm
			Dim UQ As SelectStm = UnionStatement?.SentenciaSelect

			If SQ Is Nothing Or UQ Is Nothing Then Return False
			If Not Position.HasValue Then Return False
			Return SQ.IsFromDatabase AndAlso UQ.IsFromDatabase
		End Get
	End Property

	Private Function SubqueryCode(Config As Config) As String
		Return CType(UnionStatement.Nodes.Single, SelectStm).Code(Config).SQL.Tabulado
	End Function

	Private ReadOnly Property Expressions As IEnumerable(Of Expression)
		Get
			Dim List As ExpressionList = LeftExpression.TryCast(Of ExpressionUnary)?.Content.TryCast(Of ExpressionListValue)?.Items
			If List IsNot Nothing Then Return List.Items
			Return {LeftExpression}
		End Get
	End Property

	Public Overrides Property [Operator] As OperatorType
		Get
			Return If(UseNot, OperatorType.IsNotInSubquery, OperatorType.IsInSubquery)
		End Get
		Set(value As OperatorType)
			Throw New NotImplementedException
		End Set
	End Property

	Protected Overrides Function GetWithItem() As WithItem
		Return If(UseSyntaxWith, New WithItem(SubqueryName, UnionStatement), Nothing)
	End Function

	''' <summary>
	''' Builds the left operand once as a parenthesized comma list of the dimensions' RenreVo forms.
	''' It is attached as a child node, and later calls return it unchanged.
	''' </summary>
	Friend Overrides Iterator Function Subexpresiones() As IEnumerable(Of Expression)
		If LeftExpression Is Nothing Then
			LeftExpression = Dimensions.Select(Function(d) d.Expression.RenreVo).JoinComma.Entreparentesis.ToExpression(Nothing)
			LeftExpression.Padre = Me
			Me.Nodes.Add(LeftExpression)
		End If
		Yield LeftExpression
	End Function
End Class
