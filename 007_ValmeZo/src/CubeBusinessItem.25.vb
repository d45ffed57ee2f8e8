' Builds a business item from a cube item so the cube can be serialized. It links the item to its
' catalog and derives the SQL definition from the matching column of the catalog's full join
' query. Subitems are converted recursively into nested instances.
Imports ValmeZo.Language
Imports Sydadex.Sql
''' <summary>
''' Serializable class of CubeItems -> can't hold all CubeItem properties because of loop-reference (items hierarchy)
''' </summary>
<SerializationPriority(SerializationPriorities.CubeBusinessItem)>
Public Class CubeBusinessItem
    Inherits CommonBusinessItem

    Public Sub New(catalog As CubeCatalog, cubeItem As CubeItem)
        Me.Catalog = catalog
        Me.Name = cubeItem.Name
        If cubeItem.Expression IsNot Nothing Then
            ' Finds the column whose alias matches the item name through EsIgualA. With no match,
            ' the constructor throws.
            Dim linkedColumn = catalog.FullJoinQuery.Columns.Where(Function(col) col.Alias.EsIgualA(cubeItem.Name)).FirstOrDefault
            If linkedColumn Is Nothing Then Throw New SydadexException(Language.Literals.CubeWithUnknownColumnsExceptionMessage)
            With linkedColumn
                Dim definitionText As String
                ' With a single table, the definition is that table's alias, a dot and the item
                ' name, e.g. alias T gives "T.<name>".
                If catalog.Tables.Count = 1 Then
                    'pluralize -> special treatment (patchy side-effect I guess)
                    definitionText = String.Format("{0}.{1}", catalog.Tables.Single.TableAlias, cubeItem.Name.EncorchetaSiToca)
                ElseIf cubeItem.IsMeasure() Then
                    ' With several tables, a measure uses the column's full expression text.
                    definitionText = String.Format("{0}", .Expression.ToString)
                Else
                    ' Any other item is qualified with the alias of the first table its column
                    ' expression uses.
                    definitionText = String.Format("{0}.{1}", .Expression.TablesUsed.First.TableAlias, cubeItem.Name.EncorchetaSiToca)

                End If

                ' Measures are wrapped in sum, e.g. "T.Sales" becomes "sum(T.Sales)".
                If cubeItem.IsMeasure() Then definitionText = String.Format("sum({0})", definitionText)
                Me.Definition = definitionText.ToExpression()
            End With
        End If
        If cubeItem.Expression.IsBusinessItem Then Me.Format = cubeItem.Expression.BusinessItem.Format
        ' Each subitem becomes a CubeBusinessItem on the same catalog, recursing down the
        ' hierarchy.
        If cubeItem.Subitems IsNot Nothing Then Me.Items = cubeItem.Subitems.Select(Function(item) New CubeBusinessItem(catalog, item)).ToList
    End Sub

End Class
