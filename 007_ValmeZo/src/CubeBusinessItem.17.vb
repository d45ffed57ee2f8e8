' Builds a cube business item from a cube item. It turns the item's matching full-join column into
' a definition qualified by table alias, sums measures, copies the format and builds subitems
' recursively.
Imports Sydadex.Sql

<SerializationPriority(4)>
Public Class CubeBusinessItem
    Inherits CommonBusinessItem

    Public Sub New(catalog As CubeCatalog, cubeItem As CubeItem)
        Me.Catalog = catalog
        Me.Name = cubeItem.Name

        If cubeItem.Expression IsNot Nothing Then
            ' Columns are matched by alias against the item name, and no match throws.
            Dim column = catalog.FullJoinQuery.Columns.Where(Function(col) col.Alias.EsIgualA(cubeItem.Name)).FirstOrDefault
            If column Is Nothing Then
                Throw New CronoException(Language.Literals.CubeWithUnknownColumnsExceptionMessage)
            End If
            Dim strExpression As String
            ' With one table, its alias qualifies the name. With several tables, a measure reuses
            ' the column's expression and a dimension takes the alias of the first table that
            ' expression uses.
            If catalog.Tables.Count = 1 Then
                strExpression = $"{CType(catalog.Tables, IEnumerable(Of ITable)).Single.TableAlias}.{cubeItem.Name.EncorchetaSiToca}"
            Else
                If cubeItem.IsMeasure Then
                    strExpression = $"{column.Expression.ToString}"
                Else
                    strExpression = $"{column.Expression.TablesUsed.First.TableAlias}.{cubeItem.Name.EncorchetaSiToca}"
                End If
            End If

            If cubeItem.IsMeasure Then
                ' For example, a measure over table alias t becomes sum(t.<name>).
                strExpression = $"sum({strExpression})"
            End If

            Me.Definition = strExpression.ToExpression
        End If

        If cubeItem.Expression.IsBusinessItem Then
            Me.Format = cubeItem.Expression.BusinessItem.Cast(Of ICommonBusinessItem).Format
        End If


        If cubeItem.Subitems IsNot Nothing Then
            Me.Items = cubeItem.Subitems.Select(Function(item) New CubeBusinessItem(catalog, item)).ToList
        End If

    End Sub

End Class
