' Sends a chat thread to the Anthropic Messages endpoint and turns the reply into an assistant
' ChatMessage. GetResponseAsync converts the thread history into request messages and puts the
' system message in its own field. It then posts the JSON with key and version headers and reads
' back only the text of the last content part. The private classes mirror the request and response
' JSON shapes.
Imports System.Net.Http
Imports System.Text.Json.Serialization
Imports Sydadex.Sql

Public Class AnthropicClient
    Inherits ChatClient

    Public Property ApiKey As String
    Public Property Model As String = "claude-sonnet-4-6"

    ''' <summary>
    ''' When the ANTHROPIC_API_URL environment variable is set, it replaces the default base;
    ''' "/messages" is appended as is, so the base should have no trailing slash.
    ''' </summary>
    Private ReadOnly MessagesUri As Uri = (If(Environment.GetEnvironmentVariable("ANTHROPIC_API_URL"), "https://api.anthropic.com/v1") & "/messages").ToUri()
    Private Const AnthropicVersion As String = "2023-06-01"
    ''' <summary>
    ''' Upper bound on reply length, sent with every request as max_tokens.
    ''' </summary>
    Private Const MaxTokens As Integer = 4096

    Public Sub New(apiKey As String)
        Me.ApiKey = apiKey
    End Sub

    '  ── Tipos de request ─────────────────────────────────────────────────────────

    <JsonNamingCamelCasePolicy()>
    Private Class AnthropicRequest
        Public Property Model As String
        <JsonPropertyName("max_tokens")>
        Public Property MaxTokens As Integer
        Public Property System As String
        Public Property Messages As IEnumerable(Of AnthropicMessage)
    End Class

    <JsonNamingCamelCasePolicy()>
    Private Class AnthropicMessage
        Public Property Role As String
        Public Property Content As IEnumerable(Of AnthropicContentPart)
    End Class

    <JsonNamingCamelCasePolicy()>
    Private Class AnthropicContentPart
        Public Property Type As String
        Public Property Text As String
    End Class

    '  ── Tipos de response ────────────────────────────────────────────────────────

    <JsonNamingCamelCasePolicy()>
    Private Class AnthropicResponse
        Public Property Id As String
        Public Property Content As IEnumerable(Of AnthropicContentPart)
        <JsonPropertyName("stop_reason")>
        Public Property StopReason As String
    End Class

    '  ── GetResponseAsync ─────────────────────────────────────────────────────────

    Public Overrides Async Function GetResponseAsync(thread As ChatThread) As Threading.Tasks.Task(Of ChatMessage)
        ' The list is built up front because BuildAnthropicMessages is a lazy iterator. The system
        ' message goes in the separate System field and is Nothing when the thread has none.
        Dim messages = BuildAnthropicMessages(thread).ToList()

        Dim req As New AnthropicRequest With {
            .Model = Model,
            .MaxTokens = MaxTokens,
            .System = thread.SystemMessage?.RawText(),
            .Messages = messages
        }

        Dim headers = New Dictionary(Of String, String) From {
            {"x-api-key", ApiKey},
            {"anthropic-version", AnthropicVersion}
        }

        Dim res = Await MessagesUri.HttpPostAsync(Of AnthropicRequest, AnthropicResponse)(req, headers)

        ' Only the last content part's text is used. An empty Content list gives Nothing, which is
        ' passed to GetContent unchanged.
        Dim lastContent = res.Content.LastOrDefault()?.Text
        Dim Content = ChatContent.GetContent(lastContent)

        Return New ChatMessage With {
            .Author = ChatAuthor.Assistant,
            .Content = Content
        }
    End Function

    '  ── Conversión de historial ──────────────────────────────────────────────────

    Private Iterator Function BuildAnthropicMessages(thread As ChatThread) As IEnumerable(Of AnthropicMessage)
        For Each msg In thread.History
            ' The role is the author enum name in lower case, so Assistant becomes "assistant".
            ' Each message carries a single text part holding its raw text.
            Dim role = msg.Author.ToString().ToLower()
            Yield New AnthropicMessage With {
                .Role = role,
                .Content = {New AnthropicContentPart With {.Type = "text", .Text = msg.RawText()}}
            }
        Next
    End Function

End Class
