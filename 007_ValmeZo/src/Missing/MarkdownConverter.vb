Imports Markdig
Imports Markdig.Syntax
Imports Markdig.Syntax.Inlines

''' <summary>
''' The program's markdown converter (Statics.MarkdownConverter finds it as the concrete IMarkdownConverter):
''' Markdig's HTML, each link and image address passed through uriResolver when one is given.
''' </summary>
Public Class MarkdownConverter
    Implements IMarkdownConverter

    Private Shared ReadOnly Pipeline As Markdig.MarkdownPipeline = New Markdig.MarkdownPipelineBuilder().UseAdvancedExtensions().Build()

    Public Function MarkDownTransform(markdownText As String, uriResolver As Func(Of String, String)) As String Implements IMarkdownConverter.MarkDownTransform
        Dim document = Markdig.Markdown.Parse(markdownText, Pipeline)
        If uriResolver IsNot Nothing Then
            For Each link In MarkdownObjectExtensions.Descendants(Of LinkInline)(CType(document, MarkdownObject))
                link.Url = uriResolver(link.Url)
            Next
        End If
        Return Markdig.Markdown.ToHtml(document, Pipeline)
    End Function

End Class
