Imports Sydadex.Sql

''' <summary>
''' Representa un elemento de cubo, incluyendo cualquier información
''' necesaria para formar parte de la cláusula DEFINE TO ITEM 
''' de comandos como INSERT OR UPDATE o un CREATE VIEW.
''' </summary>
<SerializationPriority(SerializationPriorities.EvaluateLast)>
Public Class CubeBusinessItem
    Inherits CommonBusinessItem

    ''' <summary>
    ''' Crea una nueva instancia de <see cref="CubeBusinessItem"/> a partir de datos del catálogo y elemento de cubo.
    ''' </summary>
    ''' <param name="catalog">El catálogo que contiene las tablas y columnas needed</param>
    ''' <param name="cubeItem">El elemento de cubo con su definición</param>
    Public Sub New(catalog As CubeCatalog, cubeItem As CubeItem)
        Me.Catalog = catalog
        Me.Name = cubeItem.Name

        If cubeItem.Expression IsNot Nothing Then

            Dim CronoCol As ICronoColumn = Nothing
            Dim ExpresSQL As String
            ' The item must match a column alias of the catalog's full join query, otherwise the
            ' cube is rejected.
            CronoCol = catalog.FullJoinQuery.Columns.Where(Function(col) col.Alias.EsIgualA(cubeItem.Name)).FirstOrDefault
            If CronoCol Is Nothing Then Throw New CronoException(Language.Literals.CubeWithUnknownColumnsExceptionMessage)

            If catalog.Tables.Count = 1 Then
                'Add table only if it was more than one
                ExpresSQL = $"{catalog.Tables.Single.TableAlias}.{cubeItem.Name.EncorchetaSiToca}"
            Else
                ' With several tables, a measure takes the column's own expression. Any other item
                ' is qualified with the first table that expression uses.
                If cubeItem.IsMeasure Then
                    ExpresSQL = $"{CronoCol.Expression.ToString}"
                Else
                    Dim table = CronoCol.Expression.TablesUsed.First
                    ExpresSQL = $"{table.TableAlias}.{cubeItem.Name.EncorchetaSiToca}"
                End If
            End If


            ' Measures are summed, for example "t.Amount" becomes "sum(t.Amount)". Other items
            ' stay ungrouped.
            If cubeItem.IsMeasure Then
                ExpresSQL = $"sum({ExpresSQL})"
            End If
            Me.Definition = ExpresSQL.ToExpression(Nothing)
        End If

        If cubeItem.Expression.IsBusinessItem Then
            Me.Format = cubeItem.Expression.BusinessItem.Cast(Of ICommonBusinessItem).Format
        End If

        If cubeItem.Subitems IsNot Nothing Then
            ' Subitems are built recursively against the same catalog.
            Me.Items = cubeItem.Subitems.Select(Function(item) New CubeBusinessItem(catalog, item)).ToList
        End If
    End Sub

End Class
