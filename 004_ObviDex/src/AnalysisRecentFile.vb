' Represents a recently opened analysis file. It decides from its location whether the file is a
' job and which icon to show, and it reopens the file through the dashboard, either directly or
' asynchronously with a cancellation token.
Imports ValmeZo
Imports Sydadex.Sql

Public Class AnalysisRecentFile
    Inherits Common.RecentFile
    Implements IAnalysisRecentFile


    Public Sub New()
        MyBase.New()
    End Sub

    Public ReadOnly Property IsJob As Boolean Implements IAnalysisRecentFile.IsJob
        Get
            ' Only a FileLocation has an extension to check, so any other kind of location is
            ' never treated as a job.
            Return TypeOf Location Is Common.FileLocation AndAlso Location.Cast(Of Common.FileLocation).FileExtension = Common.FileExtensions.Job
        End Get
    End Property

    Public ReadOnly Property Image As Common.Images32 Implements IAnalysisRecentFile.Image
        Get
            If IsJob Then Return Common.Images32.Annotations5
            Return Common.Images32.disk6
        End Get
    End Property

    Protected Overrides Function ObjetoReciente() As Object
        Return Common.Dashboard.Abrir(Location.Cast(Of Common.FileLocation).ToReportDefinition)
    End Function

    Protected Overrides Async Function ObjetoRecienteAsync(token As System.Threading.CancellationToken) As Threading.Tasks.Task(Of Object)
        Return Await Common.Dashboard.AbrirAsync(Location.Cast(Of Common.FileLocation).ToReportDefinition, token)
    End Function

End Class
