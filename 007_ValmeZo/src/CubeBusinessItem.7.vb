' Builds a business item from a cube item by turning it into a SQL definition against the
' catalog's full join query, then builds its sub-items the same way.
Imports Sydadex.Sql

<SerializationPriority(SerializationPriorities.Cube)>
Public Class CubeBusinessItem
    Inherits CommonBusinessItem



    Public Sub New(catalog As CubeCatalog, cubeItem As CubeItem)

        Me.Catalog = catalog
        Me.Name = cubeItem.Name
        If cubeItem.Expression IsNot Nothing Then
            Dim expresionCadena As String

            ' The cube item must match a full join query column by alias, or construction fails.
            Dim columna = catalog.FullJoinQuery.Columns.Where(Function(col) col.Alias.EsIgualA(cubeItem.Name)).FirstOrDefault
            If columna Is Nothing Then
                Throw New CronoException(Language.Literals.CubeWithUnknownColumnsExceptionMessage)
            End If


            ' One table means the name is qualified by that table's alias. With several tables, a
            ' measure reuses the column's own expression and a dimension takes the alias of the
            ' first table its expression uses.
            If catalog.Tables.Count = 1 Then
                expresionCadena = $"{catalog.Tables.Single().TableAlias}.{cubeItem.Name.EncorchetaSiToca}"
            Else
                If cubeItem.IsMeasure Then
                    expresionCadena = $"{columna.Expression.ToString}"
                Else
                    expresionCadena = $"{columna.Expression.TablesUsed().First.TableAlias}.{cubeItem.Name.EncorchetaSiToca}"
                End If

            End If
            ' Measures are aggregated by wrapping the chosen expression in sum(...).
            If cubeItem.IsMeasure Then expresionCadena = $"sum({expresionCadena})"

            Me.Definition = expresionCadena.ToExpression(Nothing)
        End If

        If cubeItem.Expression.IsBusinessItem Then
            Me.Format = cubeItem.Expression.BusinessItem.Cast(Of ICommonBusinessItem).Format
        End If
        If cubeItem.Subitems IsNot Nothing Then
            ' Sub-items are built recursively against the same catalog.
            Me.Items = cubeItem.Subitems.Select(Function(item) New CubeBusinessItem(catalog, item)).ToList
        End If
    End Sub

End Class
