' Base class for clients of the AI REST API. Derived classes fill Headers, and those headers go
' out with every GET and POST. Both verbs go through RequestAsync, which joins the path to the
' base URI. It wraps web errors in a message that starts with the service prefix and the caller's
' context.
Imports System.Net.Http
Imports Sydadex.Sql

Public MustInherit Class RestAI
    Friend Headers As Dictionary(Of String, String)
    Protected Async Function HttpGet(Of T)(path As String, errorMessage As String) As Task(Of T)
        Return Await RequestAsync(Of T)(path, errorMessage, New HttpClientOptions With {.AdditionHeaders = Me.Headers})
    End Function
    Protected Async Function HttpPost(Of T1, T)(path As String, content As T1, errorMessage As String) As Task(Of T)
        Return Await RequestAsync(Of T)(path, errorMessage, New HttpClientOptions With {.AdditionHeaders = Me.Headers,
                                                                            .Method = HttpMethod.Post,
                                                                            .PostContent = content?.JsonSerialize.ToStringContent(MimeType.Json)})
    End Function
    Private Async Function RequestAsync(Of T)(path As String, errorMessage As String, options As HttpClientOptions) As Task(Of T)
        Try
            Return Await CombineUrl(Uris.OpenAIUri, path).HttpRequestAsync(Of T)(options)
        Catch ex As SydadexWebException
            Throw New Exception($"OPENAI: {errorMessage} {ex.Message}", ex)
        End Try
    End Function
End Class
