' Renders a template block by running its content as a query and returning the result as an HTML
' table string.
Imports Sydadex.Sql

Public Class TableMarkdownTemplate
  Implements IMarkdownTemplate


  Public Const TableKeyword As String = "table"

  Public Function GetMarkdown(ByVal match As TemplateMatch,
                              ByVal engine As EngineContext) As String Implements IMarkdownTemplate.GetMarkdown

    Dim table = match.Content _
                     .ToSydadexConsulta _
                     .Execute(engine) _
                     .ToHtmlTable

    Return table.ToString

  End Function

End Class
