''' <summary>
''' Script node that renders a filter keyword followed by the predicate list's code in parentheses,
''' e.g. WhereFilter over predicates "a = 1" gives "WHERE (a = 1)". The keyword is CASE, WHERE or
''' FILTER depending on the filter type, and any other type throws NotImplementedException when code
''' is generated.
''' </summary>
Class ColumnFilterClause
	Inherits ScriptNode

	Friend ReadOnly PredicateList As PredicateList
	Friend ReadOnly TipoFiltro As FilterType
	Sub New(tipo As FilterType, SearchList As PredicateList)
		Me.PredicateList = SearchList
		TipoFiltro = tipo
	End Sub

	Friend Overrides Function Code(config As Config) As SqlString
		Return StringUtils.Format("{0} ({1})", TipoFiltrado(), PredicateList.Code(config))
	End Function

	Private Function TipoFiltrado() As String
		Select Case TipoFiltro
			Case FilterType.CaseFilter
				Return "CASE"
			Case FilterType.WhereFilter
				Return "WHERE"
			Case FilterType.FilterFilter
				Return "FILTER"
			Case Else
				Throw New NotImplementedException
		End Select
	End Function
End Class
