Imports Sydadex.Sql

''' <summary>
''' Plain text content whose raw text is the stored Text after TrimAllWhitespace.
''' </summary>
Public Class ChatTextContent
    Inherits ChatContent
    Public Property Text As String
    Public Overrides Function RawText() As String
        Return Text.TrimAllWhitespace
    End Function
End Class
