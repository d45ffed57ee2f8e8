' Turns a cube item into a business item of its catalog. The item's name is matched against the
' column aliases of the catalog's full join query, and the match gives a SQL definition. Measures
' are wrapped in sum(). Subitems are converted recursively with the same catalog.
Imports Sydadex.Sql

<SerializationPriority(SerializationPriorities.Higher)>
Public Class CubeBusinessItem
    Inherits CommonBusinessItem

    ''' <summary>
    ''' The Catalog field is assigned first because the column lookup below reads
    ''' Catalog.FullJoinQuery.
    ''' </summary>
    Public Sub New(catalog As CubeCatalog, cubeItem As CubeItem)
        Me.Catalog = catalog
        Name = cubeItem.Name

        If cubeItem.Expression IsNot Nothing Then
            Dim expression As String
            Dim colRef = Catalog.FullJoinQuery _
                .Columns _
                .Where(Function(col) col.Alias.EsIgualA(cubeItem.Name)) _
                .FirstOrDefault 
                          
            ' A cube item whose name matches no column alias aborts construction with
            ' SydadexException.
            If colRef Is Nothing Then       
                Throw New SydadexException(Language.Literals.CubeWithUnknownColumnsExceptionMessage)
            End If
            
            ' With one table, the column name is qualified by that table's alias. Otherwise a
            ' measure reuses the matched column's own expression, and other items are qualified by
            ' the alias of the first table that expression uses.
            If catalog.Tables.Count = 1 Then
                expression = $"{ Catalog.Tables.Single.TableAlias }.{ cubeItem.Name.EncorchetaSiToca() }"
            elseIf cubeItem.IsMeasure()
                expression = $"{ colRef.Expression.ToString() }"
            Else
                expression = $"{ colRef.Expression.TablesUsed().First.TableAlias }.{ cubeItem.Name.EncorchetaSiToca() }"
            End If

            If cubeItem.IsMeasure
                expression = $"sum({ expression })"
            End If

            Definition = expression.ToExpression(Nothing)
        End If

        If cubeItem.Expression.IsBusinessItem Then
            Format = cubeItem.Expression.BusinessItem.Cast(Of ICommonBusinessItem)().Format
        End If
        
        If cubeItem.Subitems IsNot Nothing Then Items = (From item In cubeItem.Subitems Select New CubeBusinessItem(Catalog, item)).ToList()
    End Sub
End Class
