' Adds workflow actions for the UI: commands, icon, statement lookup and SQL for recent log rows,
' all chosen by workflow type. Commands first come from the statement named by the workflow's
' ProcedureName. For an auto-named procedure they come from the table its body targets, when that
' table is found. External workflows with no statement use the commands of their file. Any other
' workflow gets a default set: open in editor, execute, deploy. Icons and log SQL branch on
' WorkflowType, and types not covered return Nothing.
Imports System.IO
Imports System.Runtime.CompilerServices
Imports System.Windows
Imports System.Windows.Media
Imports ValmeZo
Imports ValmeZo.Language
Imports Sydadex.Etl.View
Imports Sydadex.Sql
Imports DorsaVel

Namespace Sydadex.Etl
Public Module ExtensionesDeWorkflow

    <Extension> Public Function Commands(wf As Workflow, file As FileInfo, p As Proyecto, from As FrameworkElement) As IEnumerable(Of Comando)
        Dim instruction = wf.GetInstruction(p)

        If TypeOf instruction Is ProcedureStatementInfo Then
            Dim p1 = CType(instruction, ProcedureStatementInfo)
            ' The table's commands replace the procedure's own only when the body's target table
            ' exists; otherwise the code falls through to the next step.
            If p1.Autonamed Then
                Dim target = p1.BodyTableName
                Dim t = p1.Project.BuscarTabla(target)
                If t IsNot Nothing Then
                    Return t.Comandos()
                End If
            End If
        End If

        If instruction IsNot Nothing Then
            Return instruction.Comandos
        End If

        If wf.WorkflowType = WorkflowType.External Then
            ' Any null along the way, such as a missing file or main window, makes the result
            ' Nothing.
            Return wf.FileLocation.TryToFileInfo()?.Commands(from.MainWindow()?.CodeView, p, Nothing)
        End If

        ' This is the fallback when no statement is found. Execute runs the workflow interactively
        ' and is marked as the execute command; deploy sends the workflow's procedures.
        Return {New Comando(Literals.GoToDefinition, Sub() from.AbrirEnEditor(file)) With {.Id = "OpenInEditor"},
                New Comando(Literals.Execute, Sub() p.ExecuteInteractive(New ExecuteWorkflowAction(wf))).
                                                SetAsExecuteCommand,
                New Comando(Literals.DeployFlow, Sub() p.ExecuteInteractive(New DeployProceduresAction(p, wf)))
               }
    End Function

    <Extension> Public Function Icon(wf As Workflow, p As Proyecto) As ImageSource
        If wf.WorkflowType = WorkflowType.Query Then
            Return Recursos.BitmapImage("/Resources/img/16x16/elements1.png")

        ElseIf wf.WorkflowType = WorkflowType.External Then
            ' External workflows show their file's own icon, or Nothing when the file cannot be
            ' resolved.
            Return wf.FileLocation.TryToFileInfo()?.Icono

        ElseIf wf.WorkflowType = WorkflowType.LoadTable Then
            Return Recursos.BitmapImage("/Resources/img/16x16/elements2.png")

        ElseIf wf.WorkflowType = WorkflowType.StoredProcedure Then
            Return Recursos.BitmapImage("/Resources/img/16x16/package.png")

        ElseIf wf.WorkflowType = WorkflowType.ViewExtraction Then
            ' A view-extraction workflow shows the database-view icon only when its table name
            ' resolves to a view statement. Otherwise, including when nothing is found, it shows
            ' the table icon.
            Return If(TypeOf p.FindTableOrViewByName(wf.Table.FullName) Is ViewStatementInfo, Recursos.BitmapImage("/Resources/img/16x16/icon_databaseview.gif"), Recursos.BitmapImage("/Resources/img/16x16/table_sql.png"))

        ElseIf wf.WorkflowType = WorkflowType.Conditional Then
            Return Recursos.BitmapImage("/Resources/img/16x16/branch.png")
        End If
    End Function

    <Extension> Public Function GetInstruction(wf As Workflow, p As Proyecto) As StatementInfo
        Return p.FindStatementByName(wf.ProcedureName)
    End Function

    <Extension> Public Function LastLogsSql(wf As Workflow) As String
        ' The log key depends on the type: the table for view extraction, the bracketed procedure
        ' name for stored procedures, and "WORKFLOW <name>" for other types. External workflows
        ' return Nothing.
        If wf.WorkflowType = WorkflowType.ViewExtraction Then
            Return wf.Table.LastLogsSql

        ElseIf wf.WorkflowType = WorkflowType.StoredProcedure Then
            Return wf.ProcedureName.EncorchetaSiToca.LastLogsSql

        ElseIf wf.WorkflowType <> WorkflowType.External Then
            Return $"WORKFLOW {wf.Name}".NoTranslate.LastLogsSql
        End If
    End Function

End Module
End Namespace
