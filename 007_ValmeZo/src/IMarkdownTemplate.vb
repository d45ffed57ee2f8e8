' Renders a matched template block to markdown text using the engine.
Imports Sydadex.Sql
Imports ValmeZo.Language

Public Interface IMarkdownTemplate

  Function GetMarkdown(ByVal match As TemplateMatch,
                       ByVal engine As EngineContext) As String

End Interface
