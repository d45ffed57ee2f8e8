''' <summary>
''' Rewritten markdown, plus extra files as key-value pairs, produced by a transformation.
''' </summary>
Public Class TransformationResult

    Public Property Markdown As String
    Public Property Files As New List(Of KeyValuePair(Of String, String))
End Class
