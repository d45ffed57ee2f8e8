Imports System.Runtime.CompilerServices
Imports Sydadex.Sql

Public Module ExtensionesDeCatalogosCamino

    ''' <summary>
    ''' Whether the two expressions can be read in one query of the catalog: some central table of
    ''' the catalog reaches every table that either reads (an expression that reads no table fits
    ''' anywhere).
    ''' </summary>
    <Extension> Public Function ExisteCamino(cat As ICommonCatalog, expr1 As IExpression, expr2 As IExpression) As Boolean
        Dim tablesOf = Function(e As IExpression) If(e Is Nothing, New ITable() {}, e.RenreVo.ToExpression(cat).TablesUsed)
        Dim tables = tablesOf(expr1).Concat(tablesOf(expr2)).Distinct.ToList
        If tables.Count = 0 Then Return True
        Return cat.CentralTables.Any(Function(central) central.ExistsPathToAll(tables))
    End Function

End Module
