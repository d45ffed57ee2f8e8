' Builds a business item from a cube item by finding the column of the catalog's full join query
' whose alias matches the item's name, turning it into a definition expression and wrapping
' measures in a sum. It copies the format from the underlying business item and builds subitems
' recursively with the same catalog.
Imports Sydadex.Sql

<SerializationPriority(SerializationPriorities.collectionsDeBusinessItems)>
Public Class CubeBusinessItem
	Inherits CommonBusinessItem

	Public Sub New(catalog As CubeCatalog, cubeItem As CubeItem)
		MyBase.New
		Me.Catalog = catalog
		Me.Name = cubeItem.Name

		If cubeItem.Expression IsNot Nothing Then
			' A missing matching column throws at the next check.
			Dim colExp As ISydadexColumn = catalog.FullJoinQuery.Columns.Where(Function(col) col.Alias.EsIgualA(cubeItem.Name)).FirstOrDefault
			Dim tableAlias As String
			If colExp Is Nothing Then Throw New SydadexException(Language.Literals.CubeWithUnknownColumnsExceptionMessage)
			' With one table, the definition is that table's alias plus the name; otherwise
			' measures reuse the column's whole expression and other items use the first table
			' that expression uses.
			If catalog.Tables.Count = 1 Then
				tableAlias = $"{catalog.Tables.Single.TableAlias}.{cubeItem.Name.EncorchetaSiToca}"
			Else
				If cubeItem.IsMeasure Then
					tableAlias = $"{colExp.Expression.ToString}"
				Else
					tableAlias = $"{colExp.Expression.TablesUsed.First.TableAlias}.{cubeItem.Name.EncorchetaSiToca}"
				End If
			End If
			' A definition such as T.x becomes sum(T.x).
			If cubeItem.IsMeasure Then tableAlias = $"sum({tableAlias})"
			Me.Definition = tableAlias.ToExpression(Nothing)
		End If

		If cubeItem.Expression.IsBusinessItem Then
			Format = cubeItem.Expression.BusinessItem.Cast(Of ICommonBusinessItem).Format
		End If

		If cubeItem.Subitems IsNot Nothing Then Items = cubeItem.Subitems.Select(Function(item) New CubeBusinessItem(Catalog, item)).ToList
	End Sub
End Class
