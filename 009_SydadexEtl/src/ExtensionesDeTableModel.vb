' Adds table-model actions for the UI. They show rows from the model's source through the bulk
' action, open the edit dialog that fits the model's runtime type, edit a query model's catalog
' query, and build execution options. Every edit returns whether the user accepted it, so callers
' only refresh after a change.
Imports System.Runtime.CompilerServices
Imports DorsaVel
Imports DorsaVel.Paneles
Imports ValmeZo
Imports Sydadex.Sql

Namespace Sydadex.Etl
Public Module ExtensionesDeTableModel

    <Extension> Public Sub ShowValues(tableModel As TableModel, bulk As BulkAction)
        ' The data source comes from the bulk action for this model; all rows are shown through
        ' the identifier's select-all SQL.
        PanelValores.Show(bulk.GetDataSource(tableModel), tableModel.Identifier.SelectAllSql)
    End Sub

    <Extension> Public Sub ShowSourceValuesLimit(tablemodel As TableModel, bulk As BulkAction, limit As Integer)
        ' The same as ShowValues, but the SQL returns at most limit rows.
        PanelValores.Show(bulk.GetDataSource(tablemodel), tablemodel.Identifier.SelectTopSql(limit))
    End Sub

    ''' <summary>Devuelve true si se guardaron los cambios en la tableModel.</summary>
    <Extension> Public Function ShowEditDialog(tableModel As TableModel, bulk As BulkAction, p As Proyecto) As Boolean
        ' Columns are reloaded from the source only after a saved edit. A cancelled or unsupported
        ' edit falls through and returns False, the default.
        If ShowEditDialogInternal(tableModel, bulk, p) Then
            tableModel.UpdateColumnsFromSource(bulk)
            Return True
        End If
    End Function

    Private Function ShowEditDialogInternal(tableModel As TableModel, bulk As BulkAction, p As Proyecto) As Boolean
        ' Chooses the dialog by runtime type. Name and SQL models get their bulk source cast to
        ' IDataSource. Query models get the bulk action itself. Any other type returns False.
        If TypeOf tableModel Is NameTableModel Then
            Dim ds = CType(bulk.GetSource(tableModel), IDataSource)
            Return View.PanelNameTableModel.Show(tableModel, ds, p)

        ElseIf TypeOf tableModel Is SqlTableModel Then
            Dim ds = CType(bulk.GetSource(tableModel), IDataSource)
            Return View.PanelSqlTableModel.Show(tableModel, ds, p)

        ElseIf TypeOf tableModel Is QueryTableModel Then
            Return View.PanelQueryTableModel.Show(tableModel, bulk, p)
        End If
    End Function

    <Extension> Public Function ShowEditQueryDialog(tableModel As QueryTableModel, bulk As BulkAction, p As Proyecto) As Boolean
        ' A query model's source must be a catalog definition. Its text is deserialized into a
        ' common catalog and given to the properties dialog together with the current query and
        ' the catalog location.
        Dim catalog = CType(bulk.GetSource(tableModel), CatalogDefinition)
        Dim query = catalog.ReadAllText.SydadexDeserialize(Of ICommonCatalog)
        Dim options As New Wpf.Reports.PanelQueryPropertiesOptions(tableModel.Query, query, catalog.Location) With {.CatalogGuid = catalog.Guid}
        Dim panel As New Wpf.Reports.PanelQueryProperties(options)

        If panel.ShowDialog Then
            ' On accept, the target table is renamed after the new query. On cancel the model is
            ' left unchanged and the result is False.
            tableModel.Query = panel.Query
            tableModel.TargetTableName = tableModel.Query.Name
            Return True
        End If
    End Function

    <Extension> Public Function ProjectExecutionOptions(tableModel As ITableModel, p As Proyecto) As ProjectExecutionOptions
        ' A TableInfo brings its own data source, and the second argument is True only when that
        ' source is Nothing. Every other model gets True and no data source.
        If TypeOf tableModel Is TableInfo Then
            Dim ds = tableModel.Cast(Of TableInfo).DataSource
            Return New ProjectExecutionOptions(p, ds Is Nothing) With {.DataSource = ds}
        End If
        Return New ProjectExecutionOptions(p, True)
    End Function

End Module
End Namespace
