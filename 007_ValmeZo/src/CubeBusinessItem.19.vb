' Builds a business item from a cube item by resolving the item's SQL definition against the
' catalog's full-join query. Measures are wrapped in sum. Subitems become nested business items
' that share the same catalog.
Imports Sydadex.Sql

<SerializationPriority(SerializationPriorities.Low)>
Public Class CubeBusinessItem
    Inherits CommonBusinessItem
    Sub New(catalog As CubeCatalog, cubeItem As CubeItem)
        Me.Catalog = catalog
        Name = cubeItem.Name
        If cubeItem.Expression IsNot Nothing Then
            Dim expression As String
            ' Looks up the full-join column whose alias matches the item name; if none matches,
            ' the constructor throws.
            Dim col = catalog.FullJoinQuery.Columns.Where(Function(c) c.Alias.EsIgualA(cubeItem.Name)).FirstOrDefault
            If col Is Nothing Then
                Throw New SydadexException(Language.Literals.CubeWithUnknownColumnsExceptionMessage)
            ElseIf catalog.Tables.Count = 1 Then
                ' With one table, the name is qualified by that table's alias; otherwise measures
                ' reuse the column's expression and other items take the first table the
                ' expression uses.
                expression = $"{catalog.Tables.Single.TableAlias}.{cubeItem.Name.EncorchetaSiToca}"
            ElseIf cubeItem.IsMeasure Then
                expression = $"{col.Expression.ToString}"
            Else
                expression = $"{col.Expression.TablesUsed.First.TableAlias}.{cubeItem.Name.EncorchetaSiToca}"
            End If
            ' Measures aggregate, so a qualified column T.X becomes sum(T.X).
            If cubeItem.IsMeasure Then expression = $"sum({expression})"
            Definition = expression.ToExpression(Nothing)
        End If
        If cubeItem.Expression.IsBusinessItem Then
            Format = cubeItem.Expression.BusinessItem.Cast(Of ICommonBusinessItem).Format
        End If
        If cubeItem.Subitems IsNot Nothing Then
            Me.Items = cubeItem.Subitems.Select(Function(item) New CubeBusinessItem(catalog, item)).ToList
        End If
    End Sub
End Class
