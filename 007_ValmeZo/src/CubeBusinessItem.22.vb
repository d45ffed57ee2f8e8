' Builds one catalog item from a cube item. Its SQL definition comes from the matching column of
' the catalog's full join query, its format is copied when the expression refers to a business
' item, and subitems become nested items built the same way.
Imports Sydadex.Sql

<SerializationPriorityAttribute(SerializationPriorities.Maximum)>
Public Class CubeBusinessItem
    Inherits CommonBusinessItem

    Public Sub New(catalog As CubeCatalog, cubeItem As CubeItem)
        Me.Catalog = catalog
        Me.Name = cubeItem.Name

        If cubeItem.Expression IsNot Nothing Then
            ' The column is matched by comparing its alias with the item name. If no column
            ' matches, construction throws.
            Dim definitionCoincidence = catalog.FullJoinQuery.Columns.Where(Function(col) col.Alias.EsIgualA(cubeItem.Name)).FirstOrDefault
            If definitionCoincidence Is Nothing Then
                Throw New SydadexException(Language.Literals.CubeWithUnknownColumnsExceptionMessage)
            End If

            Dim strDef As String

            ' With one table, the column is qualified by that table's alias, for example alias t
            ' and name Qty give t. followed by the EncorchetaSiToca form of Qty. With several
            ' tables, a measure reuses the column's whole expression, and any other item uses the
            ' alias of the first table that expression uses.
            If catalog.Tables.Count = 1 Then
                strDef = $"{catalog.Tables.Single.TableAlias}.{cubeItem.Name.EncorchetaSiToca}"
            ElseIf cubeItem.IsMeasure Then
                strDef = $"{definitionCoincidence.Expression.ToString}"
            Else
                strDef = $"{definitionCoincidence.Expression.TablesUsed.First.TableAlias}.{cubeItem.Name.EncorchetaSiToca}"
            End If

            ' Measures are wrapped as an aggregate, so the one-table example becomes sum(t.…).
            If cubeItem.IsMeasure Then
                strDef = $"sum({strDef})"
            End If

            Definition = strDef.ToExpression
        End If

        If cubeItem.Expression.IsBusinessItem() Then
            Me.Format = cubeItem.Expression.BusinessItem.Cast(Of ICommonBusinessItem).Format
        End If

        If cubeItem.Subitems IsNot Nothing Then
            Me.Items = cubeItem.Subitems.Select(Function(item) New CubeBusinessItem(catalog, item)).ToList
        End If
    End Sub

End Class
