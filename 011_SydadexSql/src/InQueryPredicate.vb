' Renders an IN (subquery) predicate, negated by UseNot, as SQL. A literal IN is written under the
' RenreVo configuration, or when the subquery has fewer columns than the left side. Otherwise it
' is rewritten as a correlated EXISTS that matches each left expression to the subquery column at
' the same index. The subquery is named through the base SubqueryName. It is referenced by that
' name from a WITH item when UseSyntaxWith holds, and inlined as a derived table otherwise.
Imports System.Runtime.CompilerServices

Friend Class InQueryPredicate
	Inherits Predicate
	Friend ReadOnly UnionStatement As UnionStatement
	Private _SubqueryName As String
	Sub New(Left As Expression, useNot As Boolean, Union As UnionStatement)
		MyBase.New(useNot)
		Me.LeftExpression = Left
		Me.UnionStatement = Union
	End Sub

	Public Overrides Function ExpressionCode(config As Config) As String
		' Single throws unless the union holds exactly one node, and the cast needs that node to
		' be a SelectStm.
		Dim SelectSubquery As SelectStm = CType(UnionStatement.Nodes.Single, SelectStm)
		Dim SubqueryColumns = SelectSubquery.Columns
		' Example: a left side (a,b) against a one-column subquery gives 1 < 2, so the literal IN
		' form is kept rather than building an EXISTS with a missing column.
		If config.IsRenreVo Or SubqueryColumns.Count < Expressions.Count Then
			Dim NotInRenreVo As String = If(UseNot, "NOT IN", "IN")
			Return $"{LeftExpression.Code(config)} {NotInRenreVo} ({vbNewLine}{SubqueryCode(config).Tabulado.Tabulado}{vbNewLine})"
		Else
			' Left (a,b) against subquery columns x,y gives "a=subquery1.x AND b=subquery1.y".
			' Subquery columns past the left side's count get no condition.
			Dim Conditions = Expressions.Count.Range(0) _
							.Select(Function(i) New With {i, .expr = Expressions.ElementAt(i)}) _
							.Select(Function(x) New With {.Pair = x, .name = SubqueryColumns.ElementAt(x.i).Alias.EncorchetaAliasSiToca(config.Dialect)}) _
							.Select(Function(x) $"{CodigoExterior(x.Pair.expr, config)}={SubqueryName}.{x.name}").JoinAND
			Dim Exists As String
			' With WITH syntax the subquery is defined once by the WithItem from GetWithItem and
			' only named here; otherwise its SQL is inlined and aliased as SubqueryName.
			If UseSyntaxWith Then
				Exists = $"EXISTS (SELECT 1 FROM {SubqueryName} WHERE {Conditions})"
			Else
				Exists = $"EXISTS (SELECT 1 FROM ({vbNewLine}{SubqueryCode(config).Tabulado.Tabulado}{vbNewLine}) {SubqueryName} WHERE {Conditions})"
			End If
			If UseNot Then Exists = "NOT " + Exists
			Return Exists
		End If
	End Function


	''' <summary>
	''' True only when there is an enclosing select, the union yields a select, this predicate has a
	''' Position among the enclosing select's subquery predicates, and both selects are from the
	''' database.
	''' </summary>
	Private ReadOnly Property UseSyntaxWith As Boolean
		Get
			Dim SQ As SelectStm = SelectStm
			Dim UQ As SelectStm = UnionStatement?.SentenciaSelect

			If SQ Is Nothing Or UQ Is Nothing Then Return False
			' Without a position this predicate would produce no WITH item, so the EXISTS must
			' inline the subquery.
			If Not Position.HasValue Then Return False
			Return SQ.IsFromDatabase AndAlso UQ.IsFromDatabase
		End Get
	End Property

	''' <summary>
	''' A left operand as the EXISTS sees it. Inside EXISTS (SELECT 1 FROM subquery WHERE b=subquery.b) a bare
	''' column b names the subquery's own column (the condition is then always true), so a bare column of a
	''' select over one table is qualified with that table's alias (or name): t.b=subquery1.b.
	''' </summary>
	Private Function CodigoExterior(expr As Expression, config As Config) As String
		Dim codigo As String = expr.Code(config).SQL
		Dim exterior = SelectStm
		' Qualification is only attempted for a column name in an enclosing select that is not
		' from the database.
		If exterior Is Nothing OrElse exterior.IsFromDatabase OrElse Not expr.IsColumnName Then Return codigo
		If expr.ColumnIdentifier Is Nothing OrElse expr.ColumnIdentifier.Partes.Count <> 1 Then Return codigo
		Dim tablas = exterior.FromClause?.Tables?.ToList
		' A select over several tables is left alone, because the owning table cannot be chosen.
		If tablas Is Nothing OrElse tablas.Count <> 1 Then Return codigo
		Dim tabla = tablas.Single
		Dim conAlias = tabla.AliasName IsNot Nothing AndAlso Not String.IsNullOrEmpty(tabla.AliasName.Name)
		' A table without a non-empty alias is qualified only when its result set is a
		' TableFilteredResultSet.
		If Not conAlias AndAlso Not TypeOf tabla.ResultSet Is TableFilteredResultSet Then Return codigo
		Return $"{tabla.TableAlias.EncorchetaSiToca(config.ActualDialect)}.{codigo}"
	End Function

	''' <summary>
	''' Returns unindented SQL; ExpressionCode indents it twice before placing it between
	''' parentheses.
	''' </summary>
	Private Function SubqueryCode(Config As Config) As String
		Return CType(UnionStatement.Nodes.Single, SelectStm).Code(Config).SQL
	End Function

	''' <summary>
	''' A row value such as (a,b), parsed as a unary over a list value, yields its items; any other
	''' left side counts as one expression.
	''' </summary>
	Private ReadOnly Property Expressions As IEnumerable(Of Expression)
		Get
			Dim List As ExpressionList = LeftExpression.TryCast(Of ExpressionUnary)?.Content.TryCast(Of ExpressionListValue)?.Items
			If List IsNot Nothing Then Return List.Items
			Return {LeftExpression}
		End Get
	End Property

	''' <summary>
	''' The operator is derived from UseNot, so assigning it throws.
	''' </summary>
	Public Overrides Property [Operator] As OperatorType
		Get
			Return If(UseNot, OperatorType.NotInSubquery, OperatorType.InSubquery)
		End Get
		Set(value As OperatorType)
			Throw New NotImplementedException
		End Set
	End Property

	''' <summary>
	''' Read through the base WithItem property; returns Nothing when the subquery is inlined.
	''' </summary>
	Protected Overrides Function GetWithItem() As WithItem
		Return If(UseSyntaxWith, New WithItem(SubqueryName, UnionStatement), Nothing)
	End Function
End Class
