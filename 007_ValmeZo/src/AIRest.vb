' Base class for JSON HTTP calls to the OpenAI endpoint. Subclasses must fill Headers before
' calling. HttpGet and HttpPost build HttpClientOptions from those headers. Both then go through
' RequestAsync, which joins the relative path onto Uris.OpenAIUri. RequestAsync also turns a
' SydadexWebException into a plain exception carrying the caller's error text.
Imports System.Net.Http
Imports Sydadex.Sql

Public MustInherit Class AIRest
    Friend Headers As Dictionary(Of String, String)

    Protected Async Function HttpGet(Of T)(path As String, errorMessage As String) As Task(Of T)
        Dim options = New HttpClientOptions With {.AdditionalHeaders = Headers}
        Dim resp As T = Await RequestAsync(Of T)(path, errorMessage, options).PreventDeadLocks
        Return resp
    End Function

    Protected Async Function HttpPost(Of T1, T)(path As String, content As T1, errorMessage As String) As Task(Of T)
        ' A Nothing content leaves PostContent as Nothing; otherwise the object is serialized to
        ' JSON as the request body.
        Dim options As New HttpClientOptions With {.AdditionalHeaders = Headers, .Method = HttpMethod.Post, .PostContent = content?.JsonSerialize.ToStringContent(MimeType.Json)}
        Dim resp As T = Await RequestAsync(Of T)(path, errorMessage, options).PreventDeadLocks
        Return resp
    End Function

    Private Async Function RequestAsync(Of T)(path As String, errorMessage As String, options As HttpClientOptions) As Task(Of T)
        Try
            Dim resp As T = Await HttpRequestAsync(Of T)(Uris.OpenAIUri.CombineUrl(path), options).PreventDeadLocks
            Return resp
        Catch ex As SydadexWebException
            ' The message is built as "OPENAI: " plus the caller's text plus the web error, and
            ' the original exception is kept as the inner exception.
            Throw New Exception(("OPENAI: " & errorMessage & " " & ex.Message).NoTranslate(), ex)
        End Try
    End Function
End Class
