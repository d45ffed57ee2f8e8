Imports Sydadex.Sql

<SerializationPriority(SerializationPriorities.Low)>
Public Class CubeBusinessItem
    Inherits CommonBusinessItem

    ''' <summary>
    ''' Builds a Definition only when the cube item has an Expression, and builds child items
    ''' against the same catalog.
    ''' </summary>
    Public Sub New(catalog As CubeCatalog, cubeItem As CubeItem)
        Me.Catalog = catalog
        Me.Name = cubeItem.Name

        If cubeItem.Expression IsNot Nothing Then
            Dim definitionString As String
            ' The column is found by matching its alias to the item name. A name with no matching
            ' column throws instead of producing an unqualified definition.
            Dim col = catalog.FullJoinQuery.Columns.Where(Function(x) x.Alias.EsIgualA(cubeItem.Name)).FirstOrDefault
            If col Is Nothing Then
                Throw New SydadexException(Language.Literals.CubeWithUnknownColumnsExceptionMessage)
            ElseIf catalog.Tables.Count = 1 Then
                definitionString = $"{catalog.Tables.Single.TableAlias}.{cubeItem.Name.EncorchetaSiToca}"
            Else
                ' Generar una expresión que permita que el repositorio identifique las tablas responsables
                ' de los datos de la definición, y la navegación que conviene hacer
                ' Esto se debe evitar, sólo funciona si es una tabla, si es una función no hay manera de desentrañar qué tablas salen detrás
                If cubeItem.IsMeasure Then
                    definitionString = $"{col.Expression}"
                Else
                    ' With several tables, a dimension is qualified by the first table its column
                    ' expression uses.
                    definitionString = $"{col.Expression.TablesUsed.First.TableAlias}.{cubeItem.Name.EncorchetaSiToca}"
                End If
            End If

            If cubeItem.IsMeasure Then
                ' Measures are aggregated, so "t.x" becomes "sum(t.x)".
                definitionString = $"sum({definitionString})"
            End If

            Me.Definition = definitionString.ToExpression

        End If

        If cubeItem.Expression.IsBusinessItem Then
            Me.Format = cubeItem.Expression.BusinessItem.Cast(Of ICommonBusinessItem).Format
        End If

        If cubeItem.Subitems IsNot Nothing Then
            ' Recursion stops at items whose Subitems is Nothing.
            Me.Items = cubeItem.Subitems.Select(Function(item) New CubeBusinessItem(catalog, item)).ToList
        End If
    End Sub

End Class
