''' <summary>
''' Groups a catalog's joins by their Table1 and drops joins that have none. JoinsStartingIn returns
''' a table's joins, or an empty sequence for unindexed tables.
''' </summary>
Public Class JoinDicionary
	Inherits Dictionary(Of ITable, List(Of IJoin))

	Public Sub New(ByVal cat As ICatalog)
		For Each relacion In cat.Joins.EmptyIfNull
			Dim tabla = relacion.Table1
			If tabla IsNot Nothing Then
				If Not Me.ContainsKey(tabla) Then
					Me.Add(tabla, New List(Of IJoin))
				End If
				Me(tabla).Add(relacion)
			End If
		Next
	End Sub
	Public Function JoinsStartingIn(ByVal t As ITable) As IEnumerable(Of IJoin)
		If Me.ContainsKey(t) Then
			Return Me(t)
		End If
		Return {}
	End Function
End Class
