' One message in a thread: its author plus content pieces, whose raw texts RawText joins into one
' string.
Imports Sydadex.Sql

<JsonNamingCamelCasePolicy> Public Class ChatMessage
    Public Property Author As ChatAuthor
    Public Property Content As IEnumerable(Of ChatContent)
    Public Function RawText() As String
        ' A Nothing Content gives an empty join; only each piece's raw text is used.
        Dim result As String = Content _
            .EmptyIfNull _
            .Select(Function(c) New With {.c = c, .raw = c.RawText}) _
            .Select(Function(x) x.raw) _
            .JoinSpacedLines
        Return result
    End Function
End Class
