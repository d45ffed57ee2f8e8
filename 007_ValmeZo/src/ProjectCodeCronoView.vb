' Base for views whose rows come from the parsed project code. The sealed Table(context) finds the
' local project directory, reads and parses every script and job file there while logging
' progress, and hands the result to the Table overloads that subclasses supply.
Imports Sydadex.Sql

Public MustInherit Class ProjectCodeCronoView : Inherits DataTableCronoView : Implements MetadataProjectCronoView
    Protected Sub New()
    End Sub

    Public NotOverridable Overrides Function Table(context As TranspileContext) As DataTable
        Dim engineContext As EngineContext = context?.EngineContext
        ' For example, a name of Crono$statements from GetName becomes the path crono.statements.
        Dim path As String = Me.GetType.GetName.Replace("$", ".").ToLowerInvariant
        Dim directory As IO.DirectoryInfo = engineContext.LocalProjectDirectory(path)

        ' Without a project directory the view still returns its columns, with no rows.
        If directory Is Nothing Then Return EmptyTable

        Dim project As ProjectParseResult
        Using message As ILogMessage = engineContext.StartText(Language.Literals.ReadingProjectFilesElipsis)
            Dim files As List(Of IO.FileInfo) = ProjectParseResult.ProjectCode(directory)

            message.Text = String.Format(Language.Literals.ParsingParameterFilesElipsis, files.Count)
            project = ProjectParseResult.Parse(directory, files)
            message.Finish(String.Format(Language.Literals.TheParameterProjectFilesHaveBeenReadAndParsed, files.Count))
        End Using

        Return Table(project, context)
    End Function

    Public MustOverride Overloads Function Table(project As ProjectParseResult) As DataTable

    ''' <summary>
    ''' Subclasses that need the transpile context override this; by default the context is ignored.
    ''' </summary>
    Public Overridable Overloads Function Table(project As ProjectParseResult, context As TranspileContext) As DataTable
        Return Table(project)
    End Function
End Class
