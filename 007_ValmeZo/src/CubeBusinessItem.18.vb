' Builds a cube catalog's business item from a cube item, writing its SQL definition against the
' catalog's full join query and building sub-items recursively with the same catalog.
Imports Sydadex.Sql

<SerializationPriority(SerializationPriorities.DataSource)>
Public Class CubeBusinessItem
	Inherits CommonBusinessItem

    ''' <summary>
    ''' Crea una nueva instancia de <see cref="CubeBusinessItem"/>.
    ''' </summary>
    Public Sub New(catalog As CubeCatalog, cubeItem As CubeItem)
		Me.Catalog = catalog
		Me.Name = cubeItem.Name

		If cubeItem.Expression IsNot Nothing Then
			' A cube item without a matching full-join column alias throws.
			Dim col = catalog.FullJoinQuery.Columns.Where(Function(c) c.Alias.EsIgualA(cubeItem.Name)).FirstOrDefault
			If col Is Nothing Then Throw New SydadexException(Language.Literals.CubeWithUnknownColumnsExceptionMessage)
			Dim s As String
			' One table: qualify the name with its alias; several: measures take the column
			' expression, others the first used table's alias.
			If catalog.Tables.Count = 1 Then
				s = $"{catalog.Tables.Single.TableAlias}.{cubeItem.Name.EncorchetaSiToca}"
			Else
				If cubeItem.IsMeasure Then
					s = $"{col.Expression.ToString}"
				Else
					s = $"{col.Expression.TablesUsed.First.TableAlias}.{cubeItem.Name.EncorchetaSiToca}"
				End If

			End If
			' Measures aggregate, e.g. single table T gives sum(T.name).
			If cubeItem.IsMeasure Then s = $"sum({s})"
			Me.Definition = s.ToExpression(Nothing)
		End If
		If cubeItem.Expression.IsBusinessItem Then
			Me.Format = cubeItem.Expression.BusinessItem.Cast(Of ICommonBusinessItem).Format
		End If

		If cubeItem.Subitems IsNot Nothing Then Me.Items = cubeItem.Subitems.Select(Function(item) New CubeBusinessItem(catalog, DirectCast(item, CubeItem))).ToList
	End Sub

End Class
