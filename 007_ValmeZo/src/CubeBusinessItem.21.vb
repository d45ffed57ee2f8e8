' Builds a business item for a cube catalog from one cube item by turning the item into an SQL
' expression over the catalog's full join query. Measures are wrapped in a sum, and subitems are
' built recursively with the same catalog.
Imports Sydadex.Sql

''' <summary>
''' Classe que representa un <see cref="ICommonBusinessItem"/> de todo un <see cref="CubeCatalog"/>.
''' </summary>
<SerializationPriority(4)> _
Public Class CubeBusinessItem
  Inherits CommonBusinessItem

  Public Sub New(ByVal catalog As CubeCatalog, ByVal cubeItem As CubeItem)
    Me.Catalog = catalog
    Me.Name = cubeItem.Name
    If cubeItem.Expression IsNot Nothing Then

      Dim expr As String
      ' The column is matched by alias to the item name. If no column matches, an exception is
      ' thrown before any expression is built.
      Dim col As ISydadexColumn = catalog.FullJoinQuery.Columns.Where(Function(c) c.Alias.EsIgualA(cubeItem.Name)).FirstOrDefault
      If col Is Nothing Then Throw New SydadexException(Language.Literals.CubeWithUnknownColumnsExceptionMessage)
      ' With a single table, the name is qualified by that table's alias, for example alias T and
      ' item Sales give "T.Sales".
      If catalog.Tables.Count = 1 Then
        expr = String.Format("{0}.{1}", catalog.Tables.Single.TableAlias, cubeItem.Name.EncorchetaSiToca)
      Else
        ' With several tables, a measure uses the column's whole expression. Other items are
        ' qualified by the alias of the first table that expression uses.
        If cubeItem.IsMeasure() Then 'Tenemos que buscar la columna expr para poder expresarla bien.
          expr = String.Format("{0}", col.Expression.ToString())
        Else
          expr = String.Format("{0}.{1}", col.Expression.TablesUsed.First.TableAlias, cubeItem.Name.EncorchetaSiToca)
        End If

      End If
      ' Wrapping happens last, so "T.Sales" becomes "sum(T.Sales)".
      If cubeItem.IsMeasure() Then expr = String.Format("sum({0})", expr)
      Me.Definition = expr.ToExpression()

    End If
    If cubeItem.Expression.IsBusinessItem Then
      Me.Format = cubeItem.Expression.BusinessItem.Cast(Of ICommonBusinessItem).Format
    End If
    If cubeItem.Subitems IsNot Nothing Then Me.Items = cubeItem.Subitems.Select(Function(item) New CubeBusinessItem(catalog, item)).ToList
  End Sub


End Class
