' Builds a business item from a cube item by turning the cube item into a SQL expression. The
' expression points at a table column, or, for a measure drawn from several tables, at the joined
' query's column expression. Measures are wrapped in sum, and subitems are built recursively
' against the same catalog.
Imports Sydadex.Sql

<Sql.SerializationPriority(Sql.SerializationPriorities.BusinessItems)>
Public Class CubeBusinessItem
    Inherits CommonBusinessItem

    Public Sub New(catalog As CubeCatalog, cubeItem As CubeItem)
        Me.Catalog = catalog
        Me.Name = cubeItem.Name
        If cubeItem.Expression IsNot Nothing Then
            Dim theSql As String
            ' The item's name must match a column alias in the catalog's full join query, or
            ' construction fails.
            Dim theColumn = catalog.FullJoinQuery.Columns.Where(Function(col) col.Alias.EsIgualA(cubeItem.Name)).FirstOrDefault
            If theColumn Is Nothing Then
                Throw New SydadexException(Language.Literals.CubeWithUnknownColumnsExceptionMessage)
            End If
            ' With a single table aliased T, a measure named Qty becomes sum(T.Qty) and a
            ' non-measure becomes T.Qty.
            If catalog.Tables.Count = 1 Then
                theSql = $"{catalog.Tables.Single.TableAlias}.{cubeItem.Name.EncorchetaSiToca}"
            Else
                If cubeItem.IsMeasure Then
                    theSql = $"{theColumn.Expression.ToString}"
                Else
                    ' A non-measure across several tables is qualified by the first table its
                    ' column expression uses.
                    theSql = $"{theColumn.Expression.TablesUsed.First.TableAlias}.{cubeItem.Name.EncorchetaSiToca}"
                End If
            End If
            If cubeItem.IsMeasure Then
                theSql = $"sum({theSql})"
            End If
            Me.Definition = theSql.ToExpression(Nothing)
        End If
        ' Format is copied only when the cube item's expression is itself a business item.
        If cubeItem.Expression.IsBusinessItem Then
            Format = cubeItem.Expression.BusinessItem.Cast(Of ICommonBusinessItem).Format
        End If
        If cubeItem.Subitems IsNot Nothing Then
            Me.Items = cubeItem.Subitems.Select(Function(item) New CubeBusinessItem(catalog, CType(item, CubeItem))).ToList
        End If

    End Sub


End Class
