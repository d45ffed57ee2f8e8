' Turns a cube item into a catalog business item. Its definition is rebuilt as SQL text that
' points at the matching column of the catalog's full join query, and that text is then parsed.
' Subitems recurse with the same catalog.
Imports Sydadex.Sql

<SerializationPriority(SerializationPriorities.Catalog)>
Public Class CubeBusinessItem
    Inherits CommonBusinessItem

    Public Sub New(catalog As CubeCatalog, cubeItem As CubeItem)
        Me.Catalog = catalog
        Me.Name = cubeItem.Name
        If cubeItem.Expression IsNot Nothing Then
            Dim representation As String = Nothing
            ' An item with an expression but no column of the same alias in the join query is
            ' rejected with an exception.
            Dim underlyingColumn = catalog.FullJoinQuery.Columns.FirstOrDefault(Function(col) col.Alias.EsIgualA(cubeItem.Name))
            If underlyingColumn Is Nothing Then
                Throw New SydadexException(Language.Literals.CubeWithUnknownColumnsExceptionMessage)
            End If
            ' With one table, the name is qualified by that table's alias. With several tables,
            ' measures use the column's own expression and other items use the first table that
            ' expression uses.
            If catalog.Tables.Count = 1 Then
                representation = $"{ catalog.Tables.Single().TableAlias }.{ cubeItem.Name.EncorchetaSiToca() }"
            ElseIf cubeItem.IsMeasure Then
                ' En los objetos de tipo Medida, no mostramos la tabla, ya que el cambio de grano la invalida.
                representation = $"{ underlyingColumn.Expression.ToString() }"
            Else
                representation = $"{ underlyingColumn.Expression.TablesUsed().First().TableAlias }.{ cubeItem.Name.EncorchetaSiToca() }"
            End If
            ' Measures wrap whatever text was chosen, e.g. sum(T1.[Amount]) when the catalog's
            ' only table is aliased T1.
            If cubeItem.IsMeasure Then
                representation = $"sum({ representation })"
            End If
            Me.Definition = representation.ToExpression(Nothing)
        End If
        If cubeItem.Expression.IsBusinessItem Then
            Me.Format = cubeItem.Expression.BusinessItem().Cast(Of ICommonBusinessItem)().Format
        End If
        If cubeItem.Subitems IsNot Nothing Then
            Me.Items = cubeItem.Subitems.Select(Function(item) New CubeBusinessItem(catalog, item)).ToList()
        End If
    End Sub

End Class
