' Turns a cube item into a business item whose SQL definition comes from the full-join query
' column with the same alias. Measures become sum aggregates, the format comes from an underlying
' business item, and subitems recurse through this same constructor.
Imports Sydadex.Sql

<SerializationPriority(SerializationPriorities.Medium)>
Public Class CubeBusinessItem
Inherits CommonBusinessItem

  Public Sub New(catalog As CubeCatalog, cubeItem As CubeItem)
    Me.Catalog = catalog
    Me.Name = cubeItem.Name
    If cubeItem.Expression IsNot Nothing Then
      Dim expression As String
      Dim column As ISydadexColumn = catalog.FullJoinQuery.Columns.Where(Function(col) col.Alias.EsIgualA(cubeItem.Name)).FirstOrDefault()
      If column Is Nothing Then Throw New SydadexException(Language.Literals.CubeWithUnknownColumnsExceptionMessage)
      ' With one table, the column is qualified by that table's alias. Otherwise, measures reuse
      ' the column expression, and other items use the first table that the expression touches.
      If catalog.Tables.Count = 1 Then
        expression = $"{catalog.Tables.Single.TableAlias}.{cubeItem.Name.EncorchetaSiToca()}"
      ElseIf cubeItem.IsMeasure Then
        expression = $"{column.Expression.ToString()}"
      Else
        expression = $"{column.Expression.TablesUsed().First.TableAlias}.{cubeItem.Name.EncorchetaSiToca()}"
      End If
      If cubeItem.IsMeasure Then expression = $"sum({expression})"
      Me.Definition = expression.ToExpression(Nothing)
    End If
    If cubeItem.Expression.IsBusinessItem Then
      Me.Format = cubeItem.Expression.BusinessItem.Cast(Of ICommonBusinessItem).Format
    End If
    If cubeItem.Subitems IsNot Nothing Then
      Items = (From item In cubeItem.Subitems
               Select New CubeBusinessItem(catalog, item)).ToList
    End If
  End Sub

End Class
