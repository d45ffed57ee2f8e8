' Builds a business item from a cube item. Its SQL definition comes from the matching column of
' the catalog's full-join query, its format is copied from a referenced business item, and the
' constructor recurses into subitems.
Imports Sydadex.Sql

<SerializationPriority(SerializationPriorities.FourthPass)>
Public Class CubeBusinessItem
	Inherits CommonBusinessItem

	Public Sub New(catalog As CubeCatalog, cubeItem As CubeItem)


           Me.Catalog = catalog
		Me.Name = cubeItem.Name

		If cubeItem.Expression IsNot Nothing Then

			Dim exp As String
			Dim column As Sql.ISydadexColumn = catalog.FullJoinQuery.Columns.FirstOrDefault(Function(col) col.Alias.EsIgualA(cubeItem.Name))
			If column Is Nothing Then
				Throw New Sql.SydadexException(Language.Literals.CubeWithUnknownColumnsExceptionMessage)
			ElseIf catalog.Tables.Count = 1 Then
				exp = $"{catalog.Tables.Single.TableAlias}.{cubeItem.Name.EncorchetaSiToca}"
			Else
				' With several tables, a measure keeps the column's whole expression, while other
				' items are qualified by the alias of the first table that expression uses.
				If cubeItem.IsMeasure Then
					exp = $"{column.Expression}"
				Else
					exp = $"{column.Expression.TablesUsed().First.TableAlias}.{cubeItem.Name.EncorchetaSiToca}"
				End If
			End If

			' Measures are aggregated, so a measure resolved to x becomes sum(x).
			If cubeItem.IsMeasure Then exp = $"sum({exp})"
			Me.Definition = exp.ToExpression(Nothing)

		End If

		If cubeItem.Expression.IsBusinessItem Then
			Me.Format = cubeItem.Expression.BusinessItem.Cast(Of ICommonBusinessItem).Format
		End If

		If cubeItem.Subitems IsNot Nothing Then
			Me.Items = cubeItem.Subitems.Select(Function(item) New CubeBusinessItem(catalog, item)).ToList
		End If

	End Sub

End Class
