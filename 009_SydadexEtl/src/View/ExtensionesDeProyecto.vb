' Extension methods on Proyecto that run work against the project: plain queries, non-queries,
' interactive engine actions, deployment, last-log reports and Gantt views, and editing of session
' declarations. Each call builds a new ProjectExecutionHandler from new ProjectExecutionOptions.
' Overloads without a data source pass True as the options' second argument, and overloads that
' take one pass False and set DataSource. The report methods first check that the project has a
' current connection, and show an error and stop if it does not.
Imports ValmeZo
Imports Sydadex.Sql
Imports DorsaVel
Imports DorsaVel.Paneles
Imports Sydadex.Etl.View

Namespace Sydadex.Etl.View
Module ExtensionesDeProyecto

    <Runtime.CompilerServices.Extension>
    Public Sub ExecuteQuery(project As Proyecto, renreVo As String)
        ' A new default handler is built on every call, and nothing is kept between calls.
        project.ExecutionHandler.ExecuteQuery(renreVo)
    End Sub

    <Runtime.CompilerServices.Extension>
    Public Sub ExecuteLastLogsQuery(project As Proyecto, procedureName As String)
        project.ExecuteLastLogsQuery(procedureName, project.DefaultExecutionOptions)
    End Sub

    <Runtime.CompilerServices.Extension>
    Public Sub ExecuteLastLogsQuery(project As Proyecto, procedureName As String, executionOptions As ProjectExecutionOptions)
        If project.CheckAndNotifyActiveEnvironment() Then
            ' The query text comes from the LastLogsSql extension on the procedure name, and the
            ' report shows it as a table only.
            Dim sql As String = procedureName.LastLogsSql
            PanelReport.Show(New EtlReport With {.Name = procedureName, .RenreVo = sql, .VisualizationMode = EtlReportVisualizationMode.OnlyTable}, executionOptions)
        End If
    End Sub
    <Runtime.CompilerServices.Extension>
    Public Sub ShowGantt(project As Proyecto, procedureName As String)
        If project.CheckAndNotifyActiveEnvironment() Then
            Dim sql As String = procedureName.LastLogGanttSql
            ' These column names must match the columns returned by the LastLogGanttSql query,
            ' because the Gantt view reads ids, parents, names, start and end dates, and errors
            ' from them by name.
            PanelReport.Show(New EtlReport With {.Name = procedureName,
                                                 .RenreVo = sql,
                                                 .VisualizationMode = EtlReportVisualizationMode.Gantt,
                                                 .VisualizationOptions = New GanttEtlOptions With {.IdColumn = "Id", .ParentIdColumn = "ParentId", .NameColumn = "Description", .StartDateColumn = "StartDate", .EndDateColumn = "EndDate", .ErrorColumn = "MessageError"}},
                     project.DefaultExecutionOptions)
        End If
    End Sub

    <Runtime.CompilerServices.Extension>
    Public Sub ExecuteNonQuery(project As Proyecto, renreVo As String)
        project.ExecutionHandler.ExecuteNonQuery(renreVo)
    End Sub

    ''' <param name="action">Acción que realmente se ejecutará</param>
    <Runtime.CompilerServices.Extension>
    Public Sub ExecuteInteractive(project As Proyecto, action As EngineAction)
        project.ExecutionHandler.ExecuteInteractive(action)
    End Sub

    <Runtime.CompilerServices.Extension>
    Public Function DefaultExecutionOptions(p As Proyecto) As ProjectExecutionOptions
        ' These options match the ones built by the single-argument ExecutionHandler: no data
        ' source and True as the second argument.
        Return New ProjectExecutionOptions(p, True)
    End Function

    <Runtime.CompilerServices.Extension>
    Public Function ExecutionHandler(p As Proyecto) As ProjectExecutionHandler
        Return New ProjectExecutionHandler(New ProjectExecutionOptions(p, True))
    End Function

    <Runtime.CompilerServices.Extension>
    Public Function ExecutionHandler(p As Proyecto, ds As IDataSource) As ProjectExecutionHandler
        ' Giving an explicit data source switches the second argument to False, unlike the
        ' overloads that take only the project.
        Return New ProjectExecutionHandler(New ProjectExecutionOptions(p, False) With {.DataSource = ds})
    End Function

    <Runtime.CompilerServices.Extension>
    Public Function ExecutionHandler(p As Proyecto, onComplete As Action(Of ExecutionStatus)) As ProjectExecutionHandler
        Return New ProjectExecutionHandler(New ProjectExecutionOptions(p, True) With {.OnCompleteAction = onComplete})
    End Function

    <Runtime.CompilerServices.Extension>
    Public Function ExecutionHandler(p As Proyecto, ds As IDataSource, onComplete As Action(Of ExecutionStatus)) As ProjectExecutionHandler
        Return New ProjectExecutionHandler(New ProjectExecutionOptions(p, False) With {.OnCompleteAction = onComplete, .DataSource = ds})
    End Function

    <Runtime.CompilerServices.Extension>
    Public Sub Deploy(p As Proyecto, executionOptions As ProjectExecutionOptions)
        ' Deploy uses a handler from the caller's options rather than the defaults, so their data
        ' source and completion callback apply to the deployment.
        executionOptions.CreateExecutionHandler.ExecuteInteractive(New DeployProjectAction(p))
    End Sub

    <Runtime.CompilerServices.Extension>
    Public Function CheckAndNotifyActiveEnvironment(pyto As Proyecto) As Boolean

        ' The null-conditional makes a Nothing project fail the check with the same error instead
        ' of throwing.
        If pyto?.CurrentConnection Is Nothing Then
            UserInteraction.BoxError(ValmeZo.Language.Literals.AConnectionMustBeSelected)
            Return False
        End If
        Return True

    End Function

    <Runtime.CompilerServices.Extension>
    Public Function CreateDisplayFileOptions(project As Proyecto) As CreateDisplayFileOptions
        Return New CreateDisplayFileOptions With {.RootDirectory = project.Carpeta.ToDirectoryLocation(), .AvailableCatalogs = project.CatalogsDefinitions, .Engine = project.CreateEngineContext()}
    End Function

    ''' <summary>
    ''' Abre los <see cref="Proyecto.SessionDeclarations"/> si es posible.
    ''' </summary>
    <Runtime.CompilerServices.Extension>
    Public Function EditSessionDeclarations(project As Proyecto) As Boolean
        Dim panelResult = PanelEditorRenreVo.Show(New PanelEditorRenreVoOptions() With {.RenreVo = project.SessionDeclarations, .InformationText = ValmeZo.Language.Literals.InThisWindowYouCanDeclareSessionVariablesTheseVariablesWillOnlyBeTakenIntoAccountWhenExecutingCodeFromTheRenreVoEditorInThisWorkSession, .ValidateCodeType = RenreVoValidationType.SqlExpression}, project.CreateEngineContext())
        ' SessionDeclarations is replaced only when the panel is accepted, and the return value
        ' tells the caller whether that happened.
        If panelResult.IsAccepted Then
            project.SessionDeclarations = panelResult.Value
            Return True
        End If
        Return False
    End Function


End Module
End Namespace
