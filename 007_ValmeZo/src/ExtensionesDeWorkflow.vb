' Resolves where a workflow's file is and what name to show for it, depending on its WorkflowType.
Imports System.Runtime.CompilerServices
Imports Sydadex.Sql
Imports System.ComponentModel

Public Module ExtensionesDeWorkflow
    <Extension()>
    Public Function FileLocation(wf As Workflow) As FileLocation
        Dim path = wf.Path
        ' Only Psi workflows have a file.
        If wf.WorkflowType <> WorkflowType.Psi Then Return Nothing
        If path.IsAbsolutePath Then Return path.ToFileLocation
        ' A relative path is resolved against the source location. The result is Nothing if that
        ' source is not a FileLocation.
        Return wf.SourceFileLocation.TryCast(Of FileLocation)?.Combine(path, Nothing)
    End Function

    <Extension()>
    Public Function DisplayName(wf As Workflow) As String
        ' The Name, or the type in capitals, is used only for types that are not handled by the
        ' checks below.
        Dim result = If(wf.Name.IsNullOrEmpty, wf.WorkflowType.ToString.ToUpperInvariant, wf.Name)
        If wf.WorkflowType = WorkflowType.Psi Then Return wf.FileLocation.Name
        If wf.WorkflowType = WorkflowType.Storeprocedure Then Return wf.Procedure.FullName
        If wf.WorkflowType = WorkflowType.Trigger Then Return wf.Table.FullName
        Return result
    End Function

End Module
