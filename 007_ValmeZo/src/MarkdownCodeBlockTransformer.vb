''' <summary>
''' Renders ```table blocks by running their body as a query and returning an HTML table.
''' </summary>
Public Class MarkdownCodeBlockTransformer
    Inherits CodeBlockTransformer

    <Sql.Description("table")>
    Public Function Table(code As MarkdownCode, engine As EngineContext) As String
        Return code.Content.ExecuteQuery(engine).ToHtmlTable().ToXml
    End Function
End Class
