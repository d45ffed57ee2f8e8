' Builds a business item from a cube item. It finds the matching column in the catalog's full join
' query, writes an SQL expression for it, and wraps measures in sum(). It copies the format when
' the cube expression is a business item. Subitems are built recursively with the same catalog.
Imports Sydadex.Sql
Imports ValmeZo.Language

<Sql.SerializationPriority(Sql.SerializationPriorities.BusinessItem)>
Public Class CubeBusinessItem
    Inherits CommonBusinessItem

    Public Sub New(catalog As CubeCatalog, cubeItem As CubeItem)

        Me.Catalog = catalog
        Me.Name = cubeItem.Name

        If cubeItem.Expression IsNot Nothing Then

            Dim colname As String

            ' The lookup runs before any branch, so even a single-table catalog throws when no
            ' alias matches the name.
            Dim col = catalog.FullJoinQuery.Columns.Where(Function (col1) col1.Alias.EsIgualA(cubeItem.Name)).FirstOrDefault

            If col Is Nothing Then

                Throw New Sql.SydadexException(Literals.CubeWithUnknownColumnsExceptionMessage)

            End If

            If catalog.Tables.Count = 1 Then

                Dim table = catalog.Tables.Single

                colname = $"{table.TableAlias}.{cubeItem.Name.EncorchetaSiToca}"

            ElseIf cubeItem.IsMeasure Then

                colname = $"{col.Expression.ToString()}"

            Else

                ' Only the first table used by the column expression supplies the alias.
                Dim t0 = col.Expression.TablesUsed().First

                colname = $"{t0.TableAlias}.{cubeItem.Name.EncorchetaSiToca}"

            End If

            If cubeItem.IsMeasure Then

                colname = $"sum({colname})"

            End If

            Me.Definition = colname.ToExpression

        End If

        If cubeItem.Expression.IsBusinessItem Then

            Me.Format = cubeItem.Expression.BusinessItem().Cast(Of ICommonBusinessItem).Format

        End If

        ' Each subitem must be a CubeItem, or DirectCast throws.
        If cubeItem.Subitems IsNot Nothing Then Me.Items = cubeItem.Subitems.Select(Function(item) New CubeBusinessItem(catalog, DirectCast(item, CubeItem))).ToList

    End Sub

End Class
