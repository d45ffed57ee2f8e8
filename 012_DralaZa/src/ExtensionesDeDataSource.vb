' Bulk-loads DataTables or whole DataSets into a data source, each table through its own
' BulkDataTableAction. By default, tables are cleaned in Drop mode.
Imports ValmeZo
Imports Sydadex.Sql
Imports System.Data
Imports System.Runtime.CompilerServices

Public Module ExtensionesDeDataSource

    <Extension>
    Public Sub BulkDataset(ds As IDataSource, dataset As DataSet, Optional cleanMode As CleanTableMode = CleanTableMode.Drop)

        ' The DataSet name is used as the schema and is created first if missing. Each table then
        ' goes in with the same clean mode, in Tables order.
        ds.CreateSchemaIfNotExist(dataset.DataSetName)

        For Each table In dataset.Tables

            ds.BulkDataTable(CType(table, DataTable), cleanMode)

        Next

    End Sub

    <Extension>
    Public Sub BulkDataTable(ds As IDataSource, dt As DataTable, Optional cleanMode As CleanTableMode = CleanTableMode.Drop)

        ' The target table is taken from dt.TableIdentifier.
        ds.BulkDataTable(dt, dt.TableIdentifier, cleanMode)

    End Sub

    <Extension>
    Public Sub BulkDataTable(ds As IDataSource, dt As DataTable, table As IIdentifier, cleanMode As CleanTableMode)

        Dim action As New BulkDataTableAction() With {.Data = dt, .CleanMode = cleanMode, .TargetTable = table, .Connection = ds}

        action.ExecuteDefault()

    End Sub

End Module
