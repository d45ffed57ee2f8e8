' Builds a business item from a cube item: when the item has an expression, its definition is a
' SQL reference to the matching column of the catalog's full join query, wrapped in sum for
' measures, and subitems become nested items built the same way.
Imports ValmeZo.Language
Imports Sydadex.Sql

<SerializationPriority(SerializationPriorities.Level4)>
Public Class CubeBusinessItem
  Inherits CommonBusinessItem

  Public Sub New(ByVal catalog As CubeCatalog,
                 ByVal cubeItem As CubeItem)

    Me.Catalog = catalog
    Me.Name = cubeItem.Name

    If cubeItem.Expression IsNot Nothing Then

      ' The column is found by comparing its alias to the item name, and no match throws.
      Dim column = catalog.FullJoinQuery _
                          .Columns _
                          .Where(Function(col) col.Alias.EsIgualA(cubeItem.Name)) _
                          .FirstOrDefault

      If column Is Nothing Then Throw New SydadexException(Literals.CubeWithUnknownColumnsExceptionMessage)

      Dim expString As String

      ' With one table the name is qualified by that table's alias; with several, measures reuse
      ' the column's own expression and other items take the alias of the first table that
      ' expression uses.
      If catalog.Tables.Count = 1 Then
        expString = $"{catalog.Tables.Single.TableAlias}.{cubeItem.Name.EncorchetaSiToca}"
      Else
        If cubeItem.IsMeasure Then
          expString = $"{column.Expression}"
        Else
          expString = $"{column.Expression.TablesUsed.First.TableAlias}.{cubeItem.Name.EncorchetaSiToca}"
        End If
      End If

      If cubeItem.IsMeasure Then
        expString = $"sum({expString})"
      End If

      Me.Definition = expString.ToExpression(Nothing)
    End If

    If cubeItem.Expression.IsBusinessItem Then
      Me.Format = cubeItem.Expression.BusinessItem.Cast(Of ICommonBusinessItem).Format
    End If

    If cubeItem.Subitems IsNot Nothing Then
      ' DirectCast throws if a subitem is not a CubeItem.
      Me.Items = (From item In cubeItem.Subitems
                  Select New CubeBusinessItem(catalog, DirectCast(item, CubeItem))).ToList
    End If

  End Sub

End Class
