Imports Sydadex.Sql
Imports ValmeZo.Language

<SerializationPriority(4)>
Public Class CubeBusinessItem
    Inherits CommonBusinessItem

    Sub New(catalog As CubeCatalog, cubeItem As CubeItem)
        MyBase.New
        Me.Catalog = catalog
        Me.Name = cubeItem.Name
        If cubeItem.Expression IsNot Nothing Then
            ' Normalmente tendremos una columna, así que comprobamos si la estamos recuperando, y
            ' recuperamos su expresión y copiamos el original
            Dim column = catalog.FullJoinQuery.Columns.Where(Function(col As ISydadexColumn) col.Alias.EsIgualA(cubeItem.Name)).FirstOrDefault
            Dim code As String
            If column Is Nothing Then
                ' Esto ocurre cuando nos traemos sólo una parte del cubo, por ejemplo sólo los nombres
                ' de los items, sin las medidas
                ' Al final sí añadimos una excepción y obligamos al usuario a indicar la medida/dimensión
                Throw New SydadexException(Literals.CubeWithUnknownColumnsExceptionMessage)
            Else
                ' With a single table, the table alias is used whatever the column's expression
                ' is. With several tables, a measure keeps the full column expression and anything
                ' else takes the first table that expression uses.
                If Catalog.Tables.Count = 1 Then
                    code = $"{Catalog.Tables.Single.TableAlias}.{cubeItem.Name.EncorchetaSiToca}"
                ElseIf cubeItem.IsMeasure Then
                    code = $"{column.Expression.ToString}"
                Else
                    code = $"{column.Expression.TablesUsed.First.TableAlias}.{cubeItem.Name.EncorchetaSiToca}"
                End If
            End If
            ' This also applies to the single-table case. For example, a measure with expression
            ' a.Price * a.Qty becomes sum(a.Price * a.Qty).
            If cubeItem.IsMeasure Then
                ' Si la columna es una medida, siempre debemos acumularla, no sólo si proviene de metadatos
                code = $"sum({code})"
            End If
            Me.Definition = code.ToExpression()
        End If
        If cubeItem.Expression.IsBusinessItem Then
            Me.Format = cubeItem.Expression.BusinessItem.Cast(Of ICommonBusinessItem).Format
        End If
        If cubeItem.Subitems IsNot Nothing Then
            ' Subitems are built recursively against the same catalog, so each one follows the
            ' same column and measure rules.
            Me.Items = cubeItem.Subitems.Select(Function(item) New CubeBusinessItem(catalog, item)).ToList
        End If
    End Sub

End Class
