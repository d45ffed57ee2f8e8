' Builds a business item for a cube item against a catalog: it copies the name, derives a SQL
' definition from the catalog's full-join query, copies the format of an underlying business item
' when one exists, and builds sub-items recursively with the same catalog.
Option Strict Off

Imports Sydadex.Sql

<SerializationPriority(SerializationPriorities.Bottom2)>
Public Class CubeBusinessItem
    Inherits CommonBusinessItem

#Region " Properties "

    Public Sub New(catalog As CubeCatalog, cubeItem As CubeItem)

        Me.Catalog = catalog
        Me.Name = cubeItem.Name

        If cubeItem.Expression IsNot Nothing Then
            Dim expression As String
            ' The column is found by an alias equal to the item's name, and having no match
            ' throws.
            Dim column As ISydadexColumn = catalog.FullJoinQuery.Columns.Where(Function(col) col.Alias.EsIgualA(cubeItem.Name)).FirstOrDefault
            If column Is Nothing Then
                Throw New SydadexException(Language.Literals.CubeWithUnknownColumnsExceptionMessage)
            End If
            ' With one table the name is qualified by that table's alias; with several, a measure
            ' reuses the column's whole expression, while other items take the first table that
            ' expression uses.
            If catalog.Tables.Count = 1 Then
                expression = $"{catalog.Tables.Single.TableAlias}.{cubeItem.Name.EncorchetaSiToca}"
            ElseIf cubeItem.IsMeasure Then
                expression = $"{column.Expression.ToString}"
            Else
                expression = $"{column.Expression.TablesUsed.First.TableAlias}.{cubeItem.Name.EncorchetaSiToca}"
            End If
            If cubeItem.IsMeasure Then
                expression = $"sum({expression})"
            End If
            Definition = expression.ToExpression(Nothing)
        End If

        If cubeItem.Expression.IsBusinessItem Then
            Format = cubeItem.Expression.BusinessItem.Cast(Of ICommonBusinessItem).Format
        End If

        If cubeItem.Subitems IsNot Nothing Then
            Items = cubeItem.Subitems.Select(Function(item) New CubeBusinessItem(catalog, item)).ToList

        End If
    End Sub

#End Region

End Class
