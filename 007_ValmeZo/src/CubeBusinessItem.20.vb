' Turns one cube item, and recursively its subitems, into a business item whose SQL definition is
' rebuilt from the catalog's full join query. The catalog's FullJoinQuery and Tables must already
' be set when this runs, because the definition reads both.
Imports Sydadex.Sql
Imports ValmeZo.Language

<SerializationPriority(SerializationPriorities.High)> _
Public Class CubeBusinessItem
    Inherits CommonBusinessItem

    Public Sub New(catalog As CubeCatalog, cubeItem As CubeItem)
        Me.Catalog = catalog
        Me.Name = cubeItem.Name
        If Not cubeItem.Expression Is Nothing Then
            Dim definition As String
            ' The item is matched by name against the aliases of the full join query's columns,
            ' and a missing match raises the exception below.
            Dim col = catalog.FullJoinQuery.Columns.Where(Function(c) c.Alias.EsIgualA(cubeItem.Name)).FirstOrDefault
            If col Is Nothing Then
                Throw New SydadexException(Literals.CubeWithUnknownColumnsExceptionMessage)
            End If
            ' With a single table, the definition is qualified by that table's alias instead of
            ' reusing the column's own expression.
            If catalog.Tables.Count = 1 Then
                'Avoid tagging a column of query with same name of one table field
                definition = $"{catalog.Tables.Single.TableAlias}.{cubeItem.Name.EncorchetaSiToca}"
            ElseIf cubeItem.IsMeasure Then
                'Keep the formula
                definition = $"{col.Expression.ToString}"
            Else
                ' With several tables and a non-measure item, the name is qualified by the alias
                ' of the first table the column's expression uses.
                definition = $"{col.Expression.TablesUsed.First.TableAlias}.{cubeItem.Name.EncorchetaSiToca}"
            End If

            ' Measures are always aggregated: with several tables and a column expression a*b, the
            ' definition becomes sum(a*b).
            If cubeItem.IsMeasure Then
                definition = $"sum({definition})"
            End If
            Me.Definition = definition.ToExpression()
        End If

        If cubeItem.Expression.IsBusinessItem Then
            Me.Format = cubeItem.Expression.BusinessItem.Cast(Of ICommonBusinessItem)().Format
        End If

        If Not cubeItem.Subitems Is Nothing Then
            ' Subitems receive the same catalog, so nested items resolve against the same query
            ' and tables.
            Me.Items = cubeItem.Subitems.Select(Function(item) New CubeBusinessItem(catalog, item)).ToList
        End If
    End Sub
End Class
