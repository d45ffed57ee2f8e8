''' <summary>
''' Builds the SQL expression list for a GROUP BY clause as a ClausulaGroupBy. With an explicit
''' list, each non-null item is rendered through Code(config). Without one, a non-SQL config yields
''' the single item ALL for GROUP BY ALL and Nothing otherwise. In SQL mode the owning SelectStm's
''' non-calculated columns decide. Nothing is returned unless the clause is GROUP BY ALL or some
''' column TieneIndicadores, and the columns marked IncluirEnGroupBy become the expressions.
''' </summary>
Friend Class GroupClause
	Inherits ScriptNode

	Private list As ExpressionList
	Private EsGroupByAll As Boolean

	Public Sub New(groupByAll As Boolean)
		Me.EsGroupByAll = groupByAll
		Me.list = Nothing
	End Sub

	Public Sub New(l As ExpressionList)
		list = l
	End Sub

	Public Function ClausulaGroupBy(config As Config) As ClausulaGroupBy
		If list IsNot Nothing Then
			Return New ClausulaGroupBy(list.Items.Where(Function(s) Not (s.IsNull)).Select(Function(s) s.Code(config).SQL))
		Else
			If Not config.IsSql Then
				If EsGroupByAll Then
					Return New ClausulaGroupBy({"ALL"})
				Else
					Return Nothing
				End If
			Else
				If Me.SelectStm Is Nothing Then   'p.ej. create table
					Return Nothing
				End If
				Dim ncalc = Me.SelectStm.NotCalculatedColumns
				Dim numcolumnasAgrupadoras = ncalc.Where(Function(c) c.TieneIndicadores).Count
				If Not EsGroupByAll And numcolumnasAgrupadoras = 0 Then
					Return Nothing  'No hay columnas calculadas en el projection>no hay que generar Group By
				End If
				Dim cols = ncalc.Where(Function(c) c.IncluirEnGroupBy).ToList
				If EsGroupByAll Or cols.Count <> 0 And numcolumnasAgrupadoras <> 0 Then
					Dim exprs = cols.Select(Function(c) c.Expression.Code(config).SQL)
					Return New ClausulaGroupBy(exprs)
				Else
					Return Nothing
				End If
			End If
		End If
	End Function
End Class
