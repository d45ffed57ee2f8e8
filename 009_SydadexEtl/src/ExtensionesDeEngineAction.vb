Imports System.IO
Imports ValmeZo
Imports Sydadex.Sql

Namespace Sydadex.Etl
''' <summary>
''' The workflows a job file runs, for the job tree (NodeJobs, NodeWorkflowFile): a workflow file itself, an EXECUTE
''' WORKFLOW action, or those of the actions of a job. Nothing when the job runs no workflow or can't be read.
''' </summary>
Public Module ExtensionesDeEngineAction

    <Runtime.CompilerServices.Extension>
    Public Function TryGetWorkflows(action As EngineAction) As IEnumerable(Of Workflow)
        If TypeOf action Is ExecuteWorkflowAction Then
            Dim wf = DirectCast(action, ExecuteWorkflowAction).Workflow
            Return If(wf Is Nothing, Nothing, {wf})
        ElseIf TypeOf action Is JobAction Then
            Dim wfs = DirectCast(action, JobAction).Actions.EmptyIfNull.SelectMany(Function(a) a.TryGetWorkflows.EmptyIfNull).ToList
            Return If(wfs.Count = 0, Nothing, wfs)
        End If
        Return Nothing
    End Function

    <Runtime.CompilerServices.Extension>
    Public Function TryGetWorkflows(file As FileInfo) As IEnumerable(Of Workflow)
        Dim wf = file.TryCronoDeserialize(Of Workflow)()
        If wf IsNot Nothing Then Return {wf}
        Return file.TryCronoDeserialize(Of EngineAction)()?.TryGetWorkflows
    End Function

End Module
End Namespace
