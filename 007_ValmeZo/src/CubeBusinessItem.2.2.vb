' Turns a cube item into a business item whose definition is an SQL expression over the catalog's
' tables, and builds subitems the same way. The item's name must match a column alias of the
' catalog's full join query, or construction throws. Measures are wrapped in a sum aggregate.
Imports ValmeZo.Language
Imports Sydadex.Sql

<SerializationPriority(4)>
Public Class CubeBusinessItem
    Inherits CommonBusinessItem

    Public Sub New(ByVal catalog As CubeCatalog, ByVal cubeItem As CubeItem)
        Me.Catalog = catalog
        Me.Name = cubeItem.Name
        If cubeItem.Expression IsNot Nothing Then
            Dim column = catalog.FullJoinQuery.Columns.Where(Function(col) col.Alias.EsIgualA(cubeItem.Name)).FirstOrDefault
            If column Is Nothing Then Throw New SydadexException(Literals.CubeWithUnknownColumnsExceptionMessage)
            Dim expr As String
            ' With a single table, the column is addressed through that table's alias. A measure
            ' over several tables reuses the joined column's whole expression. Any other item uses
            ' the first table its expression touches. Example: one table aliased t and a measure
            ' Amount give t.Amount, then sum(t.Amount).
            If catalog.Tables.Count() = 1 Then
                Dim table = catalog.Tables.Single
                expr = $"{table.TableAlias}.{cubeItem.Name.EncorchetaSiToca}"
            ElseIf (cubeItem.IsMeasure()) Then
                Dim table = column.Expression
                expr = $"{table.ToString }"
            Else
                Dim table = column.Expression.TablesUsed.First()
                expr = $"{table.TableAlias}.{cubeItem.Name.EncorchetaSiToca}"
            End If

            If cubeItem.IsMeasure() Then
                'hay que sumar!
                expr = $"sum({expr})"
            End If

            Me.Definition = expr.ToExpression(Nothing)
        End If

        If cubeItem.Expression.IsBusinessItem() Then
            Me.Format = cubeItem.Expression.BusinessItem().Cast(Of ICommonBusinessItem).Format
        End If

        If cubeItem.Subitems IsNot Nothing Then
            Items = cubeItem.Subitems.Select(Function(item) New CubeBusinessItem(catalog, CType(item, CubeItem))).ToList
        End If

    End Sub
End Class
