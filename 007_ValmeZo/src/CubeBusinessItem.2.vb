' Builds a business item, and recursively its subitems with the same catalog, from a cube item.
' When the cube item has an expression, its Definition is derived from the column of the catalog's
' full join query whose alias equals the item name; that column must exist or construction throws.
' Measures are wrapped in sum(), and the format is copied when the cube item's expression is a
' business item.
Imports Sydadex.Sql
Imports System.Linq.Expressions
Imports System.Text.Json.Serialization

<SerializationPriority(SerializationPriorities.ReferencedByLast)>
Public Class CubeBusinessItem
    Inherits CommonBusinessItem
    Sub New(catalog As CubeCatalog, cubeItem As CubeItem)
        Me.Catalog = catalog
        Me.Name = cubeItem.Name
        If cubeItem.Expression IsNot Nothing Then
            Dim columna = (From col In catalog.FullJoinQuery.Columns Where col.Alias.EsIgualA(cubeItem.Name) Select col).FirstOrDefault
            Dim defString As String
            If columna Is Nothing Then
                Throw New SydadexException(Language.Literals.CubeWithUnknownColumnsExceptionMessage)
            End If
            ' With one table, every item refers to that table's alias. With several, a measure
            ' reuses the whole column expression, while a non-measure uses the alias of the first
            ' table the column expression uses. For example, a measure on a.x * b.y gives sum(a.x
            ' * b.y).
            If catalog.Tables.Count = 1 Then
                defString = $"{catalog.Tables.Single.TableAlias}.{cubeItem.Name.EncorchetaSiToca}"
            Else
                If cubeItem.IsMeasure() Then
                    defString = $"{columna.Expression.ToString}"
                Else
                    defString = $"{columna.Expression.TablesUsed.First.TableAlias}.{cubeItem.Name.EncorchetaSiToca}"
                End If
            End If
            If cubeItem.IsMeasure() Then
                defString = $"sum({defString})"
            End If
            Me.Definition = defString.ToExpression
        End If
        If cubeItem.Expression.IsBusinessItem Then
            Me.Format = cubeItem.Expression.BusinessItem.Cast(Of ICommonBusinessItem).Format
        End If
        If cubeItem.Subitems IsNot Nothing Then
            Me.Items = (From item In cubeItem.Subitems Select New CubeBusinessItem(catalog, item)).ToList
        End If
    End Sub
End Class
