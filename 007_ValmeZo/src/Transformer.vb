''' <summary>
''' Base for steps that rewrite markdown content using an engine context.
''' </summary>
Public MustInherit Class Transformer
    Public MustOverride Function Transform(content As String, engine As EngineContext) As String
End Class
