' Builds tree nodes for ETL job files. Bulk-job nodes list the action's tables. Export-job nodes
' list the queries of the action's source, and groups of queries nest recursively. A query node
' finds its job-file node by walking up the tree. It refreshes its query's catalog before each use
' and, after an edit, has the job node reserialize the whole action back to disk. Each node gets
' its children lazily through ObtenedorHijos and ConstructorNodos.
Imports ValmeZo
Imports DralaZa
Imports Sydadex.Etl.View
Imports Sydadex.Sql
Imports DorsaVel
Imports DorsaVel.Acciones
Imports DorsaVel.Paneles
Imports DorsaVel.Reports

Namespace Sydadex.Etl
Public Class NodeBulkJobFile
    Inherits NodoArchivo
    Friend ReadOnly Action As BulkAction
    Private ReadOnly PropertiesCommand As Comando

    Public Sub New(file As IO.FileInfo, action As BulkAction, p As Proyecto)
        MyBase.New(p, file)
        Me.Action = action
        PropertiesCommand = New Comando(ValmeZo.Language.Literals.Properties, AddressOf ShowProperties)
        AutoLeerHijos = True
        ' Properties goes first, followed by a Nothing entry, and the inherited commands come
        ' after them.
        Comandos = {PropertiesCommand, Nothing}.Concat(Comandos)
        ' The lambda captures the constructor's action parameter, so the table list is read each
        ' time children are loaded, not copied here.
        ObtenedorHijos = Function() action.Tables
        ConstructorNodos = Function(t) New NodeTableModelEtl(t, Project)
        ComandoDobleClick = PropertiesCommand
    End Sub

    Private Sub ShowProperties()
        ' The node refreshes only when the panel reports True. Nothing is written to the file
        ' here.
        If PanelDataModelDiagram.Show(Action, FileInfo, Project) Then
            Actualizar()
        End If
    End Sub

End Class

Public Class NodeExportJobFile
    Inherits NodoArchivo
    Friend ReadOnly Action As ExportJobAction
    Private ReadOnly PropertiesCommand As Comando
    Protected ReadOnly ShowDataModelDiagramCommand As Comando

    Public Sub New(file As IO.FileInfo, action As ExportJobAction, project As Proyecto)
        MyBase.New(project, file)
        Me.Action = action
        PropertiesCommand = New Comando(ValmeZo.Language.Literals.Properties, AddressOf ShowProperties)
        ' The diagram command is enabled only while the action has a Source. OverwriteFile
        ' re-raises this check.
        ShowDataModelDiagramCommand = New Comando(ValmeZo.Language.Literals.ShowDataModel, AddressOf ShowDataModelDiagram, Function() Me.Action.Source IsNot Nothing) With {
            .Icono = Recursos.BitmapImage("/Resources/img/16x16/branch.png")
        }
        AutoLeerHijos = True
        ToolTip = $"{action.Name}: {action.Description}"
        ObtenedorHijos = Function() action.Source.Items
        ConstructorNodos = Function(query) New NodeExportQuery(project, query)
        ' The resulting order is Properties, Nothing, the inherited commands, and then the diagram
        ' command appended last.
        Comandos = {PropertiesCommand, Nothing}.Concat(Comandos).ConcatOne(ShowDataModelDiagramCommand)
        ComandoDobleClick = PropertiesCommand
    End Sub

    Private Sub ShowProperties()
        If PanelExportJob.Show(Action, Project.CatalogsDefinitions) Then
            OverwriteFile()
            Actualizar()
        End If
    End Sub

    Private Sub ShowDataModelDiagram()
        PanelDataModelDiagram.Show(Action.Source, Project)
    End Sub

    ''' <summary>
    ''' This serializes the whole action and replaces the file text. ShowProperties and every child
    ''' query edit go through here, so the file always reflects the in-memory action.
    ''' </summary>
    Friend Sub OverwriteFile()
        FileInfo.WriteText(Action.SydadexSerialize)
        ShowDataModelDiagramCommand.RaiseCanExecuteChanged()
    End Sub

End Class

Public Class NodeExportQuery
    Inherits Nodo

    ''' <summary>
    ''' Walks up NodoPadre until it reaches a NodeExportJobFile. The result is Nothing when no such
    ''' ancestor exists.
    ''' </summary>
    Public ReadOnly Property NodeExportJobFile As NodeExportJobFile
        Get
            Dim n = NodoPadre
            Do While n IsNot Nothing AndAlso TypeOf n IsNot NodeExportJobFile : n = n.NodoPadre : Loop
            Return n
        End Get
    End Property
    Public ReadOnly Property Project As Proyecto
    Public ReadOnly Property ExportQuery As ExportQuery
    Private ReadOnly QueryPropertiesCommand As Comando
    Private ReadOnly ExportToExcelCommand As Comando
    Private ReadOnly ShowRenreVoCommand As Comando
    Private ReadOnly ShowValuesCommand As Comando

    Public Sub New(project As Proyecto, exportQueryBase As IExportQueryBase)
        QueryPropertiesCommand = New Comando(ValmeZo.Language.Literals.EditQuery, AddressOf QueryProperties) With {
            .Icono = Recursos.BitmapImage("/Resources/img/16x16/pencil.png")
        }
        ExportToExcelCommand = New Comando(ValmeZo.Language.Literals.ExportToExcel, AddressOf ExportToExcel)
        ShowRenreVoCommand = New Comando(ValmeZo.Language.Literals.ShowSql, AddressOf ShowRenreVo)
        ShowValuesCommand = New Comando(ValmeZo.Language.Literals.ShowValues, AddressOf ShowValues)
        Me.Project = project
        Texto = exportQueryBase.Name
        ' A leaf ExportQuery gets the query commands. Any other item is treated as an
        ' ExportQueryGroup whose items become recursive child nodes. For groups, ExportQuery stays
        ' Nothing and no commands are set.
        If TypeOf exportQueryBase Is ExportQuery Then
            Dim eq = CType(exportQueryBase, ExportQuery)
            ExportQuery = eq
            Comandos = {QueryPropertiesCommand, ShowRenreVoCommand, ShowValuesCommand, ExportToExcelCommand}
            ComandoDobleClick = QueryPropertiesCommand
            Icono = Recursos.BitmapImage("/Resources/img/16x16/table_sql.png")
        Else
            ObtenedorHijos = Function() CType(exportQueryBase, ExportQueryGroup).Items
            ConstructorNodos = Function(eqb) New NodeExportQuery(project, eqb)
            Icono = Recursos.BitmapImage("/Resources/img/16x16/folder_closed.png")
        End If
    End Sub

    Private Sub QueryProperties()
        ' The catalog is re-resolved before every use of Query.Catalog, so the dialog sees the
        ' project's current catalog.
        UpdateQueryCatalog()
        Dim opt = New PanelQueryPropertiesOptions(ExportQuery.Query)
        Dim p = New PanelQueryProperties(opt)
        If p.ShowDialog Then
            Texto = p.Query.Name
            ' The query is replaced in memory first, so that OverwriteFile on the parent job node
            ' serializes the edited version.
            ExportQuery.Query = p.Query
            NodeExportJobFile.OverwriteFile()
        End If
    End Sub

    Private Sub ExportToExcel()
        Dim ec As EngineContext = Project.CreateEngineContext()
        ' Results go to a new temporary .xlsx file. The Using block disposes the workbook after
        ' SaveAs and before target.Start runs.
        Dim target = TempDirectory.GetTempFile(FileExtensions.xlsx)
        Using workBook = ExportQuery.Table(ec).DataSet.ToExcelWorkbook
            workBook.SaveAs(target.FullName)
        End Using
        target.Start()
    End Sub

    Private Sub ShowRenreVo()
        UpdateQueryCatalog()
        PanelRenreVo.ShowDialog(ExportQuery.Query.RenreVo, New PanelRenreVoOptions With {.Catalog = ExportQuery.Query.Catalog})
    End Sub

    Private Sub ShowValues()
        UpdateQueryCatalog()
        PanelValores.Mostrar(ExportQuery.Query.Catalog, ExportQuery.Query.RenreVo)
    End Sub

    Private Sub UpdateQueryCatalog()
        ' The catalog is looked up by the query's CatalogGuid in a freshly created engine context.
        ' A missing catalog raises SydadexException instead of leaving a stale one.
        Dim catalog = Project.CreateEngineContext.GetCatalogByGuid(ExportQuery.CatalogGuid)
        If catalog Is Nothing Then Throw New SydadexException(ValmeZo.Language.Literals.UnexpectedErrorTheCatalogOfTheQueryHasNotBeenLocated)
        ExportQuery.Query.Catalog = catalog
    End Sub

End Class
End Namespace
