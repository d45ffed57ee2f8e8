''' <summary>
''' Turns Markdown into output text, resolving URIs through the given function.
''' </summary>
Public Interface IMarkdownConverter

    Function MarkDownTransform(markdownText As String, uriResolver As Func(Of String, String)) As String

End Interface
