''' <summary>
''' Base class for predicates; it holds the operands and a UseNot flag fixed at construction.
''' WithItem caches the result of GetWithItem, but a Nothing result is recomputed on the next read.
''' SubqueryName is built once from the enclosing select's WithPrefix, "subquery" and the 1-based
''' Position among that select's subquery predicates; prefix "w_" at position 2 gives "w_subquery2".
''' Without a position the number is empty.
''' </summary>
Friend MustInherit Class Predicate
	Inherits Expression
	Friend LeftExpression As Expression
	Friend RightExpression As Expression
	Friend ReadOnly UseNot As Boolean

	Public Sub New(useNot As Boolean)
		Me.UseNot = useNot
	End Sub

	Public MustOverride Property [Operator] As OperatorType

	Public Overrides Function IsResultAggregable() As Boolean
		Return True
	End Function

	Public ReadOnly Property WithItem As WithItem
		Get
			If _WithItem Is Nothing Then
				_WithItem = GetWithItem()
			End If
			Return _WithItem
		End Get
	End Property

	Protected Overridable Function GetWithItem() As WithItem
		Return Nothing
	End Function

	Private _WithItem As WithItem
	Private _SubqueryName As String
	Protected ReadOnly Property SubqueryName As String
		Get
			If _SubqueryName Is Nothing Then
				Dim Prefijo = SelectStm?.WithPrefix
				Dim Pos = Position

				_SubqueryName = $"{Prefijo}subquery{If(Pos, String.Empty)}"
			End If
			Return _SubqueryName
		End Get
	End Property

	Protected ReadOnly Property Position As Integer?
		Get
			Dim Lista As List(Of Predicate) = (SelectStm?.SubqueryPredicates).EmptyIfNull.ToList
			If Lista.Contains(Me) Then
				Return Lista.IndexOf(Me) + 1
			Else
				Return Nothing
			End If
		End Get
	End Property
End Class
