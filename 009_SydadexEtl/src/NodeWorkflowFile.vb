' Shows a workflow file as a tree of workflow nodes. The file node uses the list handed to its
' constructor on the first read and reloads from the file on later reads. When the file holds a
' single unnamed group, the file node shows that group's items directly and enables deploying it.
' Each workflow node takes its commands from the workflow and then inserts history and
' execute-from-here entries after the EXECUTE command. Execute-from-here runs this node and the
' sibling nodes after it as one ad hoc group.
Imports System.Windows.Controls
Imports System.Windows.Media
Imports ValmeZo
Imports Sydadex.Etl.View
Imports Sydadex.Sql
Imports DorsaVel

Namespace Sydadex.Etl
Public Class NodeWorkflowFile
    Inherits NodoArchivo
    Public Property WorkFlows As IEnumerable(Of Workflow)
    Public ReadOnly Property ActionName As String
    ''' <summary>
    ''' This holds a workflow only when the file's content is a single unnamed group. It gates the
    ''' deploy command.
    ''' </summary>
    Dim SingleWorkflow As Workflow
    Private ReadOnly LastExecutionGanttCommand As Comando = New Comando(ValmeZo.Language.Literals.ShowGanttDiagram, Sub() ShowLastExecutionGanttDiagram, Nothing) With {
            .Icono = Recursos.BitmapImage("/Resources/img/16x16/document_chart.png")
        }
    Private ReadOnly LastLogsCommand As Comando = New Comando(ValmeZo.Language.Literals.ShowLoadsHistory, Sub() ShowLoadsHistory) With {
            .Id = "LastLogs",
            .Icono = Recursos.BitmapImage("/Resources/img/16x16/document_chart.png")
    }
    Private ReadOnly DeploySingleWorkflowCommand As Comando = New Comando(ValmeZo.Language.Literals.DeployFlow, AddressOf DeployProceduresOfFlow, Function() SingleWorkflow IsNot Nothing) With {.BindVisibility = True}

    Public Sub New(file As IO.FileInfo, wfs As IEnumerable(Of Workflow), actionName As String, p As Proyecto)
        MyBase.New(p, file)
        _ActionName = actionName
        WorkFlows = wfs

        AutoLeerHijos = True
        ' GetWorkflowsNodes already yields nodes, so the constructor only casts them.
        ConstructorNodos = Function(n) DirectCast(n, Nodo)
        ObtenedorHijos = AddressOf GetWorkflowsNodes
        Comandos = Comandos.Concat(
        {
            Nothing,
            LastLogsCommand,
        LastExecutionGanttCommand,
            Nothing,
            DeploySingleWorkflowCommand,
            ActualizarCommand})
    End Sub

    Private Sub ShowLastExecutionGanttDiagram()
        Project.ShowGantt(ActionName)
    End Sub

    Private Sub ShowLoadsHistory()
        PanelLoadsHistory.Show(ActionName, Project.DefaultExecutionOptions)
    End Sub

    Private Iterator Function GetWorkflowsNodes() As IEnumerable(Of NodeWorkflow)
        ' The iterator body runs on enumeration, so this reset happens on every child read.
        SingleWorkflow = Nothing
        ' The constructor's list is consumed once. Clearing it makes later reads, for example
        ' after ActualizarCommand, reload from the file, and an unreadable file yields an empty
        ' list.
        Dim wFlows = WorkFlows : WorkFlows = Nothing
        If wFlows Is Nothing Then wFlows = FileInfo.TryGetWorkflows.EmptyIfNull.ToList
        ' Example: a file with one Group named "" shows that group's items and sets
        ' SingleWorkflow. A named group, or two top-level workflows, is shown as is.
        If wFlows.Count = 1 AndAlso wFlows.Single.WorkflowType = WorkflowType.Group AndAlso wFlows.Single.Name.IsNullOrEmpty() Then
            SingleWorkflow = wFlows.Single
            wFlows = SingleWorkflow.Items
        End If
        For Each wf In wFlows.EmptyIfNull
            Yield New NodeWorkflow(wf, FileInfo, Project)
        Next
    End Function

    Private Sub DeployProceduresOfFlow()
        Project.ExecuteInteractive(New DeployProceduresAction(Project, SingleWorkflow))
    End Sub

End Class

Public Class NodeWorkflow
    Inherits Nodo
    Private ReadOnly Workflow As Workflow
    Private ReadOnly Project As Proyecto

    Public Sub New(wf As Workflow, file As IO.FileInfo, p As Proyecto)
        Workflow = wf
        Me.Project = p
        Texto = wf.DisplayName
        Icono = wf.Icon(p)
        Dim lComandos = wf.Commands(file, p, Me)
        If wf.Items.IsNotNullOrEmpty Then
            CollapseAllCommand.Name = ValmeZo.Language.Literals.Collapse
            lComandos = lComandos.Concat({Nothing, CollapseAllCommand})
        End If
        Comandos = lComandos.ToList
        ' The `?.` skips Nothing entries. Double-click runs the "OpenInEditor" command when one
        ' exists and is Nothing otherwise.
        ComandoDobleClick = Comandos.FirstOrDefault(Function(c) c?.Id = "OpenInEditor")
        ' Both helpers insert right after EXECUTE, so the final order is EXECUTE, ExecuteFromHere,
        ' and then the history command. Without EXECUTE, IndexOf gives -1 and both insert at
        ' position 0.
        AddLastLogsCommand()
        AddExecuteFromHereCommand()
        ' A file-type workflow whose file does not exist is drawn in red.
        If wf.WorkflowType = WorkflowType.File AndAlso Not wf.FileLocation().Exists Then Foreground = Brushes.Red

        MyBase.AutoExpandir = True
        AutoLeerHijos = True
        ConstructorNodos = Function(item) New NodeWorkflow(item, file, p)
        ObtenedorHijos = Function() wf.Items
    End Sub

    Private Sub AddExecuteFromHereCommand()
        Dim lComandos = Comandos.ToList
        Dim cmdExecute = Comandos.FirstOrDefault(Function(c) c?.Id = "EXECUTE")
        ' The command is enabled only when the parent node holds more than one item.
        Dim cmdExecuteFromHere = New Comando(ValmeZo.Language.Literals.ExecuteFromHere, AddressOf ExecuteFromHere, Function() NodoPadre IsNot Nothing AndAlso DirectCast(NodoPadre, ItemsControl).Items.Count > 1) With {
            .BindVisibility = True,
            .Icono = Recursos.BitmapImage("/Resources/img/16x16/media_play.png")
        }
        lComandos.Insert(lComandos.IndexOf(cmdExecute) + 1, cmdExecuteFromHere)
        Comandos = lComandos
    End Sub

    Private Sub AddLastLogsCommand()
        Dim lComandos = Comandos.ToList
        Dim cmdLastLogs = Comandos.FirstOrDefault(Function(c) c?.Id = "LastLogs")
        ' This keeps the history command from being added twice when the workflow's own commands
        ' already include one with Id "LastLogs".
        If cmdLastLogs IsNot Nothing Then Exit Sub
        Dim cmdExecute = Comandos.FirstOrDefault(Function(c) c?.Id = "EXECUTE")
        cmdLastLogs = New Comando(ValmeZo.Language.Literals.ShowLoadsHistory, Sub() PanelLoadsHistory.Show(Workflow.ShortDescription, Project.DefaultExecutionOptions)) With {
            .Id = "LastLogs",
            .Icono = Recursos.BitmapImage("/Resources/img/16x16/document_chart.png")
        }
        lComandos.Insert(lComandos.IndexOf(cmdExecute) + 1, cmdLastLogs)
        Comandos = lComandos
    End Sub

    Private Sub ExecuteFromHere()
        Dim lWF As New List(Of Workflow)
        Dim start = False
        ' Items before this node are skipped. With siblings A, B and C, running from B executes B
        ' and then C, wrapped in a new Group workflow.
        For Each wf As Nodo In DirectCast(NodoPadre, ItemsControl).Items
            If wf Is Me Then start = True
            If start AndAlso TypeOf wf Is NodeWorkflow Then lWF.Add(DirectCast(wf, NodeWorkflow).Workflow)
        Next
        Dim myWf = New Workflow(WorkflowType.Group) With {.WorkflowItems = lWF}
        Project.ExecuteInteractive(New ExecuteWorkflowAction(myWf))
    End Sub

End Class
End Namespace
