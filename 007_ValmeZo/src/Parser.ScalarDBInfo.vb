Imports System.Runtime.CompilerServices
Imports Sydadex.Sql

Public Module ExtensionesDeDataModel
    '<summary>
    '  Removes de chace of df tables. They will be recharged at the next call
    '</summary>
    <Extension()>
    Public Sub Forget(model As IDataModel)
        ' Any other model type is left as it is.
        If TypeOf (model) Is DbInfo Then
            model.Cast(Of DbInfo).ForgetTables()
        ElseIf TypeOf (model) Is SchemaInfo Then
            model.Cast(Of SchemaInfo).ForgetTablesAndRoutines()
        End If
    End Sub

    '<summary>
    '  Search "table" by name on "model".
    '  Return Nothing if the table was not found
    '</summary>
    <Extension()>
    Public Function FindTable(model As IDataModel, tableName As String) As ITableModel
        Return model.FindTable(tableName.ToIdentifier)
    End Function

    '<summary>
    '  Search "table" by name on "model".
    '  Return Nothing if the table was not found
    '</summary>
    <Extension()>
    Public Function FindTable(model As IDataModel, table As IIdentifier) As ITableModel
        ' The first equivalent match wins, and the result is Nothing when none match.
        Return model.Tables.Where(Function(t) t.Identifier.IsTableNameEquivalent(table)).FirstOrDefault()
    End Function


    <Extension()>
    Public Function FindTableChildren(model As IDataModel, table As ITableModel) As List(Of ITableModel)
        ' Children are tables with a join that names this table as parent. A table whose Joins is
        ' Nothing counts as having none.
        Return model.Tables.Where(Function(t) t.Joins.EmptyIfNull().Any(Function(j) j.ParentName.ToIdentifier.IsTableNameEquivalent(table.Identifier))).ToList()
    End Function

    <Extension()>
    Public Function KeyColumns(table As ITableModel) As IEnumerable(Of ICommonTableColumn)
        ' A table whose Columns is Nothing has no key columns.
        Return table.Columns.EmptyIfNull().Where(Function(column) column.IsPk)
    End Function

    <Extension()>
    Public Function PrimaryKeys(table As ITableModel) As IEnumerable(Of String)
        Return table.KeyColumns().Select(Function(c) c.Name)
    End Function

End Module
