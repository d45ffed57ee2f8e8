' Builds a business item from a cube item, turning its column into a SQL expression. The
' expression is alias-qualified, or the raw column expression for multi-table measures, and every
' measure is wrapped in sum. The item also copies its format from a referenced business item and
' recursively builds sub-items with the same catalog.
Imports Sydadex.Sql

<SerializationPriority(SerializationPriorities.High)>
Public Class CubeBusinessItem
    Inherits CommonBusinessItem

    Public Sub New(catalog As CubeCatalog, cubeItem As CubeItem)

        Me.Catalog = catalog
        Me.Name = cubeItem.Name

        If cubeItem.Expression IsNot Nothing Then
            Dim sql As String

            Dim col = catalog.FullJoinQuery.Columns.Where(Function(column) column.Alias.EsIgualA(cubeItem.Name)).FirstOrDefault

            ' The cube item's name must match a column alias in the catalog's full join query.
            If col Is Nothing Then Throw New SydadexException(Language.Literals.CubeWithUnknownColumnsExceptionMessage)

            ' With one table, measure "Amount" on alias "t" becomes sum over "t." plus the name
            ' from EncorchetaSiToca. With several tables, a measure uses the column's own
            ' expression.
            If catalog.Tables.Count = 1 Then
                sql = $"{catalog.Tables.Single.TableAlias}.{cubeItem.Name.EncorchetaSiToca}"
            ElseIf cubeItem.IsMeasure Then
                sql = $"{col.Expression.ToString}"
            Else
                sql = $"{col.Expression.TablesUsed.First.TableAlias}.{cubeItem.Name.EncorchetaSiToca}"
            End If
            If cubeItem.IsMeasure Then
                sql = $"sum({sql})"
            End If
            Me.Definition = sql.ToExpression()
        End If
        If cubeItem.Expression.IsBusinessItem Then
            Me.Format = cubeItem.Expression.BusinessItem.Cast(Of ICommonBusinessItem)().Format
        End If
        If cubeItem.Subitems IsNot Nothing Then
            ' Each sub-item is cast to CubeItem and built recursively with the same catalog.
            Me.Items = cubeItem.Subitems.Select(Function(item) New CubeBusinessItem(catalog, CType(item, CubeItem))).ToList()
        End If

    End Sub

End Class
