' Represents a USING clause that lists extra tables by alias; the constructor rejects any dotted
' name. Tables resolves each alias through CatalogoTabla and drops those it cannot find. In SQL
' output the clause throws; otherwise it is written from the resolved aliases.
Imports System.Runtime.CompilerServices

Friend Class UsingClause
	Inherits ScriptNode
	Private TableNameList As TableNameList

	Sub New(List As TableNameList)
		TableNameList = List
		For Each ele In TableNameList.Items
			If ele.FullName.Split("."c).Count <> 1 Then
				Throw New QueryException("Nombre incorrecto de tabla adicional en cláusula USING. Debe emplearse el alias.", Nothing)
			End If
		Next
	End Sub

	Public ReadOnly Property Tables As IEnumerable(Of ITable)
		Get
			Return TableNameList.Items _
				   .Select(Function(i) CatalogoTabla?.GetTableByAlias(i.FullName)) _
				   .SkipNulls
		End Get
	End Property

	Friend Overrides Function Code(config As Config) As SqlString
		If config.IsSql Then
			Throw New QueryException("La clusula USING no aplica en sintaxis SQL estándar", Nothing)
		Else
			' When no alias resolves, the names are written as given; when some do, only the
			' resolved tables' aliases appear.
			If Tables Is Nothing OrElse
			   Tables.Count = 0 Then
				Return StringUtils.Format("USING ({0})", String.Join(",", TableNameList.Items.Select(Function(t) t.FullName)))
			Else
				Return StringUtils.Format("USING ({0})", String.Join(",", Tables.Select(Function(t) t.TableAlias)))
			End If
		End If
	End Function
End Class
