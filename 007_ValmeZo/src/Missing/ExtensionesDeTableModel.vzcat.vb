Imports System.Runtime.CompilerServices
Imports Sydadex.Sql

Public Module ExtensionesDeTableModel

    ''' <summary>
    ''' The table of the same data model that the join points at (its ParentName): a catalog
    ''' table looks among the tables of its catalog. Nothing when the table belongs to no model or
    ''' no table matches.
    ''' </summary>
    <Extension> Public Function GetParentTable(table As ITableModel, join As IJoinModel) As ITableModel
        Dim model = TryCast(TryCast(table, ITable)?.Catalog, IDataModel)
        Return (model?.Tables).EmptyIfNull.FirstOrDefault(Function(t) t.Identifier.IsTableNameEquivalent(join.ParentName))
    End Function

    ''' <summary>
    ''' Whether the table reaches every one of the tables through its joins (a table reaches
    ''' itself): the tables a business item reads must all be reachable from a central table.
    ''' </summary>
    <Extension> Public Function ExistsPathToAll(table As ITable, tables As IEnumerable(Of ITable)) As Boolean
        Return tables.EmptyIfNull.All(Function(t) table.ExistsPathTo(t))
    End Function

End Module
