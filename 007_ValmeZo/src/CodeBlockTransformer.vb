' Replaces each backtick-fenced block in the markdown, letting the concrete subclass render a
' block by its language, and stores the rewritten text in Result, which each Transform call
' overwrites.
Imports System.Text.RegularExpressions

Public MustInherit Class CodeBlockTransformer
    Inherits Transformer

    Public Const RegExPattern = "```(.*?)```"

    Public ReadOnly Result As New TransformationResult

    Public Overrides Function Transform(content As String, engine As EngineContext) As String
        Result.Markdown = content.RegExReplace(RegExPattern, Function(match) Me.Evaluator(match, engine))
        Return Result.Markdown
    End Function

    Private Function Evaluator(match As Match, engine As EngineContext) As String
        Dim code As New MarkdownCode(match)
        Dim method = Me.GetType.GetMethodsWithDescription(code.Language)
        ' A block with no matching method is kept verbatim, ticks included.
        If method Is Nothing Then Return code.AllContentAndTicks
        Return CStr(method.Invoke(Me, New Object() {code, engine}))
    End Function
End Class
