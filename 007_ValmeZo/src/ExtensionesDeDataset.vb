' Extension methods that enumerate a DataSet's tables, rows and constraints as typed sequences,
' look tables up by name or by a type's table identifier, and move tables between DataSets.
' ToDictionary maps each table name to that table's row list, and both JSON methods serialize that
' dictionary.
Imports System.IO
Imports System.Runtime.CompilerServices
Imports Sydadex.Sql

Public Module ExtensionesDeDataset

    <Extension()>
    Public Function DataTables(ds As DataSet) As IEnumerable(Of DataTable)
        ' Tables is a non-generic collection, so each item is cast to DataTable.
        Return ds.Tables.Cast(Of Object).Select(Function(dt) DirectCast(dt, DataTable))
    End Function

    <Extension()>
    Public Function DataRows(ds As DataSet) As IEnumerable(Of DataRow)
        Return ds.DataTables.SelectMany(Function(t) t.DataRows)
    End Function

    <Extension()>
    Public Sub ImportDataTables(ds As DataSet, tables As IEnumerable(Of DataTable))

        For Each table In tables

            ' On a name clash the incoming table itself is renamed, with "_" and RandomHex(5)
            ' appended.
            If ds.GetTableByName(table.TableName) IsNot Nothing Then
                table.TableName &= "_" & Maths.RandomHex(5)
            End If
            ds.ImportDataTable(table)

        Next

    End Sub

    <Extension>
    Public Sub ImportDataTable(ds As DataSet, dt As DataTable)

        ' A DataTable can belong to only one DataSet, so it is detached first; Tables.Add would
        ' throw otherwise.
        If dt.DataSet IsNot Nothing Then
            dt.DataSet.Tables.Remove(dt)
        End If
        ds.Tables.Add(dt)

    End Sub

    <Extension()>
    Public Sub SaveJsonString(ds As DataSet, file As FileInfo)
        ds.ToDictionary.JsonSerializeToFile(file)
    End Sub

    <Extension()>
    Public Function ToJsonString(ds As DataSet) As String
        Return ds.ToDictionary.JsonSerialize
    End Function

    <Extension()>
    Public Function ToDictionary(ds As DataSet) As Dictionary(Of String, Object)
        Dim dic As New Dictionary(Of String, Object)
        For Each dt As DataTable In ds.DataTables
            dic.Add(dt.TableName, dt.ToDictionaryList)
        Next
        Return dic
    End Function

    <Extension()>
    Public Function AllConstraints(ds As DataSet) As IEnumerable(Of Constraint)
        Return ds.DataTables.SelectMany(Function(t) t.DataConstraints)
    End Function

    <Extension()>
    Public Function AllForeignKeyConstraints(ds As DataSet) As IEnumerable(Of ForeignKeyConstraint)
        Return ds.AllConstraints.OfType(Of ForeignKeyConstraint)
    End Function

    <Extension()>
    Public Function GetTableByName(ds As DataSet, tableName As String) As DataTable
        ' Nothing when no table has this name.
        Return ds.DataTables.FirstOrDefault(Function(t) t.TableName = tableName)
    End Function

    <Extension()>
    Public Function GetTableByName(ds As DataSet, tableType As Type) As DataTable
        ' The table name comes from the Name of the type's table identifier.
        Dim tid As IIdentifier = tableType.TableIdentifier
        Return ds.GetTableByName(tid.Name)
    End Function
    <Extension()>
    Public Sub RemoveAllForeignKeyConstraints(ds As DataSet)
        ' ToList takes a snapshot first, because removing from a Constraints collection while
        ' enumerating it would break the loop.
        For Each foreignKey In ds.AllForeignKeyConstraints.ToList
            foreignKey.Table.Constraints.Remove(foreignKey)
        Next
    End Sub

End Module
