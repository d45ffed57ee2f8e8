' Keeps a recent-file entry that can be reopened as a dashboard and shown with a job or report
' image. IsJob checks the location's file extension, and Image uses that result. Both reopening
' overrides build the same report definition from the file location, one opening it synchronously
' and one asynchronously with cancellation.
Imports ValmeZo
Imports Sydadex.Sql

Public Class AnalysisRecentFile
    Inherits RecentFile
    Implements IAnalysisRecentFile


    Public ReadOnly Property IsJob As Boolean Implements IAnalysisRecentFile.IsJob
        Get
            ' AndAlso runs the type check first, so the cast only happens for file locations; any
            ' other location counts as a report.
            Return TypeOf Location Is IFileLocation AndAlso Location.Cast(Of IFileLocation)().FileExtension = FileExtensions.r3lDashboardJob
        End Get
    End Property
    Public ReadOnly Property Image As Images32 Implements IAnalysisRecentFile.Image
        Get
            Dim imagen As Images32
            If IsJob Then
                imagen = Images32.Job32x32
            Else
                imagen = Images32.Report32x32
            End If
            Return imagen
        End Get
    End Property

    Protected Overrides Function ObjetoReciente() As Object
        Return Dashboard.Abrir(Location.Cast(Of IFileLocation)().ToReportDefinition)
    End Function
    ''' <summary>
    ''' The token goes to Dashboard.AbrirAsync so the opening can be cancelled.
    ''' </summary>
    Protected Overrides Async Function ObjetoRecienteAsync(token As System.Threading.CancellationToken) As Task(Of Object)
        Return Await Dashboard.AbrirAsync(Location.Cast(Of IFileLocation)().ToReportDefinition, token)
    End Function
End Class
