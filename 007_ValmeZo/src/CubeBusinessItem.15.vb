' Builds a business item for one cube item and recurses into its subitems. The SQL definition
' comes from the catalog's full join query column whose alias equals the item name. Measures are
' wrapped in sum() before the text is parsed into an expression.
Imports Sydadex.Sql
Imports ValmeZo.Language

<SerializationPriority(SerializationPriorities.Priority_3)>
Public Class CubeBusinessItem
    Inherits CommonBusinessItem

    Sub New(catalog As CubeCatalog, cubeItem As CubeItem)
        Me.Catalog = catalog
        Me.Name = cubeItem.Name

        If cubeItem.Expression IsNot Nothing Then

            Dim definitionText As String
            Dim c = catalog.FullJoinQuery.Columns.Where(Function(col) col.Alias.EsIgualA(cubeItem.Name)).FirstOrDefault

            ' An item with an expression but no same-named column in the join query cannot be
            ' placed, so construction stops here.
            If c Is Nothing Then Throw New CronoException(Literals.CubeWithUnknownColumnsExceptionMessage)

            If catalog.Tables.Count = 1 Then
                definitionText = $"{catalog.Tables.Single.TableAlias}.{cubeItem.Name.EncorchetaSiToca}"
            Else
                If cubeItem.IsMeasure Then
                    ' With several tables a measure keeps the column's whole expression, so a
                    ' column a.Qty * a.Price gives sum(a.Qty * a.Price).
                    definitionText = $"{c.Expression.ToString}"
                Else
                    ' A non-measure uses the alias of the first table its column expression reads.
                    definitionText = $"{c.Expression.TablesUsed.First.TableAlias}.{cubeItem.Name.EncorchetaSiToca}"
                End If
            End If

            If cubeItem.IsMeasure = True Then
                definitionText = $"sum({definitionText})"
            End If

            Me.Definition = definitionText.ToExpression

        End If

        If cubeItem.Expression.IsBusinessItem Then Me.Format = cubeItem.Expression.BusinessItem.Cast(Of ICommonBusinessItem).Format
        If cubeItem.Subitems IsNot Nothing Then Me.Items = cubeItem.Subitems.Select(Function(item) New CubeBusinessItem(catalog, item)).ToList
    End Sub

End Class
