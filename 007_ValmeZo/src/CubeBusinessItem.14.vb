' Builds a business item for one cube item, and recursively for its subitems, deriving a SQL
' definition from the catalog's full join query and tables. The catalog's FullJoinQuery and Tables
' must already be set when this runs.
Imports Sydadex.Sql

<Sydadex.Sql.SerializationPriorityAttribute(Sydadex.Sql.SerializationPriorities.MiddleObjectLoad)>
Public Class CubeBusinessItem
    Inherits CommonBusinessItem

    Public Sub New(catalog As CubeCatalog, cubeItem As CubeItem)

        Me.Catalog = catalog

        Me.Name = cubeItem.Name

        If cubeItem.Expression IsNot Nothing Then
            Dim columnName As String
            ' The column is matched by alias against the item name. An item that has an expression
            ' but no such column is rejected with an exception.
            Dim column As Sydadex.Sql.ISydadexColumn = catalog.FullJoinQuery.Columns.Where(Function(col) col.Alias.EsIgualA(cubeItem.Name)).FirstOrDefault()
            If column Is Nothing Then

                Throw New Sydadex.Sql.SydadexException(ValmeZo.Language.Literals.CubeWithUnknownColumnsExceptionMessage)
            End If
            If catalog.Tables.Count = 1 Then

                columnName = $"{catalog.Tables.Single.TableAlias}.{cubeItem.Name.EncorchetaSiToca}"
            Else
                ' With several tables, a measure keeps the column's whole expression, so a column
                ' over "a.Qty*a.Price" later becomes "sum(a.Qty*a.Price)".
                If cubeItem.IsMeasure() Then
                    columnName = $"{column.Expression.ToString()}"
                Else
                    columnName = $"{column.Expression.TablesUsed().First.TableAlias}.{cubeItem.Name.EncorchetaSiToca}"
                End If
            End If
            If cubeItem.IsMeasure Then
                columnName = $"sum({columnName})"
            End If
            Me.Definition = columnName.ToExpression()
        End If
        If cubeItem.Expression.IsBusinessItem Then
            Me.Format = (cubeItem.Expression.BusinessItem.Cast(Of ICommonBusinessItem)).Format
        End If
        If cubeItem.Subitems IsNot Nothing Then
            Me.Items = cubeItem.Subitems.Select(Function(item) New CubeBusinessItem(catalog, item)).ToList
        End If

    End Sub

End Class
