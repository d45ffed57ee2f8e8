''' <summary>
''' Ordered collection of assignments that starts with the constructor's item and enumerates as
''' ISqlVariable. ToExpressionDictionary keys each expression by its bracket-free name, and Code
''' lists the items comma-separated inside parentheses.
''' </summary>
Class VariableAssignmentList
	Inherits bp
	Implements IEnumerable(Of ISqlVariable)

	Friend ReadOnly Items As New List(Of VariableAssignment)
	Public Sub New(var As VariableAssignment)
		Items.Add(var)
	End Sub

	Friend Function ToExpressionDictionary() As ExpressionDictionary

		Dim dict As New ExpressionDictionary

		For Each assign As ISqlVariable In Me

			dict.Add(assign.Name, assign.Expression)
		Next
		Return dict

	End Function

	Friend Overrides Function Code(config As Config) As SqlString

		' Uses the RenreVo rendering, not config, to decide whether every item fits on a
		' single line.
		Dim sd As Boolean = Items.Any(Function(i) i.CodeRenreVo.Lineas.Count <> 1)

		Dim t As String = $"({String.Join(",", Items.Select(Function(n) n.Code(config)))})"
		' The joined text is collapsed with EnUnaLinea only when every item's RenreVo rendering is
		' a single line; otherwise its line breaks are kept.
		If Not sd Then
			t = t.EnUnaLinea()
		End If

		Return t

	End Function

#Region "Interfaz Ienumerable"
	Public Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
		Return Items.GetEnumerator()
	End Function

	Public Function GetEnumerator() As IEnumerator(Of ISqlVariable) Implements IEnumerable(Of ISqlVariable).GetEnumerator
		Return Items.GetEnumerator()
	End Function
#End Region


	Public Overrides Function Value() As Object
		Return Me
	End Function

	''' <summary>
	''' The body is empty, so this yields no subexpressions.
	''' </summary>
	Friend Overrides Iterator Function Subexpresiones() As IEnumerable(Of Expression)
	End Function

End Class
