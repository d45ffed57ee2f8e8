' Shows the project's job files as a folder node, with children taken from the project's JobFiles.
' NodeGenerator picks the node type from each file's deserialized content. The node's commands are
' those of the jobs directory plus refresh, and a file created through them is added straight away
' as a child node.
Imports ValmeZo
Imports Sydadex.Etl.View
Imports Sydadex.Sql

Namespace Sydadex.Etl
Public Class NodeJobs
    Inherits Wpf.NodoCarpeta

    Private ReadOnly Project As Proyecto
    Public Sub New(p As Proyecto)
        Me.Project = p
        Me.Texto = Common.Language.Literals.Jobs
        Me.ConstructorNodos = AddressOf Me.NodeGenerator
        Me.ObtenedorHijos = Function() p.JobFiles
        ' Files created by these commands arrive through OnNewFileCreatedFromCommands.
        Me.Comandos = p.JobsDirectory.Commands(p, Me, AddressOf OnNewFileCreatedFromCommands).Concat({Me.ActualizarCommand})
    End Sub

    Private Sub OnNewFileCreatedFromCommands(file As IO.FileInfo)
        Me.AddChildNode(file)
    End Sub


    Private Function NodeGenerator(file As IO.FileInfo) As Wpf.Nodo
        ' Yields Nothing when the file does not deserialize as an EngineAction.
        Dim job As EngineAction = file.TryCronoDeserialize(Of EngineAction)()


        ' Order matters: any job with workflows becomes a workflow node even if it is an export or
        ' bulk job. Failed or unmatched files fall back to a plain file node.
        If job IsNot Nothing Then
            Dim workflows As List(Of Sql.Workflow) = job.TryGetWorkflows()?.ToList
            If workflows IsNot Nothing Then
                ' A JobAction supplies its own name, and any other job uses the file name without
                ' extension.
                Dim name As String = If(TypeOf job Is JobAction, job.Cast(Of JobAction)().Name, file.NameWithoutExtension)
                Return New NodeWorkflowFile(file, workflows, name, Project)
            ElseIf TypeOf job Is ExportJobAction Then
                Return New NodeExportJobFile(file, DirectCast(job, ExportJobAction), Project)
            ElseIf TypeOf job Is BulkAction Then
                Return New NodeBulkJobFile(file, DirectCast(job, BulkAction), Project)
            End If
        End If
        Return New NodoArchivo(Project, file)
    End Function

End Class
End Namespace
