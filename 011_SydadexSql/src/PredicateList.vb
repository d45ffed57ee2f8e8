' Holds predicate expressions joined by a single connective, AND or OR; once one is assigned, a
' different one throws. SqlsWhere takes the items that are dimensional filters and SqlsHaving the
' items that carry indicators. Both return AND items separately and group OR items into one
' parenthesized string. ExpressionCode joins every item, and Evaluate short-circuits in the same
' way as the connective. A one-item list collapses to its inner expression through
' ExpressionInterior.
Imports System.Runtime.CompilerServices

Friend Class PredicateList
	Inherits Expression
	Friend ReadOnly Items As New List(Of Expression)
	''' <summary>
	''' Items added here keep their existing parent; only Add sets Padre.
	''' </summary>
	Sub New(predicates As IEnumerable(Of Expression))
		Items.AddRange(predicates)
	End Sub

	Sub New(predicate As Expression)
		Add(predicate)
	End Sub

	''' <summary>
	''' Assigning the connective first marks it as chosen, so a later conflicting assignment throws.
	''' </summary>
	Sub New(predicate1 As Expression, predicate2 As Expression, tipo As TiposUnionFiltros)
		TipoUnion = tipo
		Add(predicate1)
		Add(predicate2)
	End Sub

	''' <summary>
	''' A single item is reported as AND whatever was assigned, so Evaluate treats it the same way
	''' either way.
	''' </summary>
	Public ReadOnly Property UnionType As TiposUnionFiltros
		Get
			If IsAnd OrElse Items.Count = 1 Then
				Return TiposUnionFiltros.AND
			Else
				Return TiposUnionFiltros.OR
			End If
		End Get
	End Property

	''' <summary>
	''' Mutates and returns the same list; it throws when tipo conflicts with a connective already
	''' assigned.
	''' </summary>
	Public Shared Function Nuevo(PredicateList As PredicateList, expr As Expression, tipo As TiposUnionFiltros) As PredicateList
		PredicateList.Add(expr)
		PredicateList.TipoUnion = tipo
		Return PredicateList
	End Function

	''' <summary>
	''' The default AND does not count as assigned, so the first assignment may change it freely.
	''' </summary>
	Private TipoUnionAsignado As Boolean = False
	Private _TiposUnion As TiposUnionFiltros = TiposUnionFiltros.AND
	Public Property TipoUnion As TiposUnionFiltros
		Get
			Return _TiposUnion
		End Get
		Set(value As TiposUnionFiltros)
			' Setting OR and then AND throws; repeating the same value is accepted.
			If TipoUnionAsignado And Not value = _TiposUnion Then
				Throw New ArgumentException("Todos los operadores AND/OR deben ser iguales dentro de un mismo predicado")
			End If
			TipoUnionAsignado = True
			_TiposUnion = value
		End Set
	End Property

	Sub New()
	End Sub

	Public ReadOnly Property Count As Integer
		Get
			Return Items.Count
		End Get
	End Property

	Private Sub Add(item As Expression)
		Items.Add(item)
		item.Padre = Me
	End Sub

	Public Function SqlsWhere(config As Config) As IEnumerable(Of String)
		' AND fragments are returned one by one for the caller to combine. OR fragments become one
		' string, so {"a=1","b=2"} gives {"(a=1 OR b=2)"}, and an empty result stays empty.
		Dim Strings = Items.Where(Function(i) i.IsDimensionalFilter).Select(Function(i) i.Code(config).SQL).ToArray
		If TipoUnion = TiposUnionFiltros.AND Or
		   Strings.Count = 0 Then Return Strings
		Return {"(" + String.Join(" OR ", Strings) + ")"}
	End Function

	Public Function SqlsHaving(config As Config) As IEnumerable(Of String)
		' Same grouping as SqlsWhere, applied to the items that have indicators, for the HAVING
		' clause.
		Dim Strings = Items.Where(Function(i) i.TieneIndicadores).Select(Function(i) i.Code(config).SQL).ToArray
		If TipoUnion = TiposUnionFiltros.AND Or
		   Strings.Count = 0 Then Return Strings
		Return {"(" + String.Join(" OR ", Strings) + ")"}
	End Function

	Public Overrides Function ExpressionCode(config As Config) As String
		Dim Operador As String = If(TipoUnion = TiposUnionFiltros.OR, " OR ", " AND ")
		' Items whose SQL is Nothing are left out, so they add no connective.
		Dim Strings = Items.Select(Function(i) New With {i, .item = i.Code(config).SQL}).Where(Function(a) a.item IsNot Nothing) _
						   .Select(Function(a) a.item)
		Return String.Join(Operador, Strings)
	End Function


	Public ReadOnly Property IsAnd As Boolean
		Get
			Return TipoUnion = TiposUnionFiltros.AND
		End Get
	End Property

	''' <summary>
	''' The getter unwraps each item to its inner expression. The setter replaces the items without
	''' setting their parent.
	''' </summary>
	Public Property Predicates As IEnumerable(Of IExpression)
		Get
			Dim c As New List(Of IExpression)
			For Each Expr As IExpression In Items
				If TypeOf Expr Is Expression Then
					c.Add(DirectCast(Expr, Expression).ExpressionInterior)
				Else
					c.Add(Expr)
				End If
			Next
			Return c
		End Get
		Set(value As IEnumerable(Of IExpression))
			Items.Clear()
			For Each i In value
				Items.Add(i)
			Next
		End Set
	End Property

	Public Overrides ReadOnly Property ExpressionInterior As Expression
		Get
			' A single-item list stands for its only item; otherwise the list is its own inner
			' expression.
			Return If(Count = 1, Items.Single.ExpressionInterior, Me)
		End Get
	End Property

	''' <summary>
	''' Unlike ExpressionInterior, this returns Nothing unless exactly one item exists.
	''' </summary>
	Public Function ExpressionInteriorPredicate() As Expression
		Return If(Count = 1, Items.Single.ExpressionInterior, Nothing)
	End Function


	''' <summary>
	''' Any Undefined item makes the result Undefined, and DBNull counts as false. AND stops at the
	''' first false and OR at the first true; [false, true] under OR returns true at the second
	''' item. Otherwise the last item's result is returned, and an empty list gives False.
	''' </summary>
	Friend Overrides Function Evaluate(config As Config) As Object
		Dim Resultado As Boolean
		For Each item In Items
			Dim val As Object = item.Evaluate(config)
			If val Is Undefined.Value Then Return Undefined.Value
			Resultado = val IsNot DBNull.Value AndAlso SydadexConvert.ToBoolean(val)
			If Not Resultado And UnionType = TiposUnionFiltros.AND Then Return False
			If Resultado And UnionType = TiposUnionFiltros.OR Then Return True
		Next
		Return Resultado
	End Function

	Public Overrides Function IsResultAggregable() As Boolean
		Return True
	End Function
End Class
