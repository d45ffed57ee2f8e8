' Sends a chat thread to the OpenAI Responses endpoint and returns the reply as an assistant
' ChatMessage. GetResponseAsync calls BuildInput to turn the thread's optional system message and
' its history into role-tagged messages. It wraps them with the model name, posts them with a
' bearer key, and reads the single output message whose text parts are joined into lines.
Imports System.Text.Json.Serialization
Imports Sydadex.Sql

Partial Public Class OpenAiClient
    Inherits ChatClient

    Public Sub New(apiKey As String)
        Me.ApiKey = apiKey
    End Sub

    Public Property ApiKey As String

    ''' <summary>
    ''' The base URL comes from the OPENAI_API_URL environment variable when it is set, otherwise
    ''' the default, with "/responses" appended; it is read once when the instance is created.
    ''' </summary>
    ReadOnly ResponsesUri As Uri = (If(Environment.GetEnvironmentVariable("OPENAI_API_URL"), "https://api.openai.com/v1") & "/responses").ToUri

    Public Property Model As String = "gpt-4.1"

    <JsonNamingCamelCasePolicy()>
    Private Class ChatRequest
        Public Property Model As String
        Public Property Input As IEnumerable(Of OpenAiMessage)
    End Class

    <JsonNamingCamelCasePolicy()>
    Friend Class OpenAiMessage
        Public Property Role As String
        Public Property Content As IEnumerable(Of OpenAiMessagePart)
    End Class

    <JsonNamingCamelCasePolicy()>
    Private Class OpenAiResponse
        Public Property Id As String
        Public Property Output As IEnumerable(Of IOutputItem)
    End Class

    Friend Class OutputMessage
        Inherits OpenAiMessage
        Implements IOutputItem
        Public Property Id As String Implements IOutputItem.Id
        Public Property Status As String
    End Class

    <JsonNamingCamelCasePolicy()>
    Friend Class OpenAiMessagePart
        Public Property Type As String
        Public Property Text As String
    End Class

    Public Overrides Async Function GetResponseAsync(thread As ChatThread) As Task(Of ChatMessage)
        Dim input = BuildInput(thread)
        ' ToList makes the lazy BuildInput iterator run in full before the request is posted.
        Dim request As New ChatRequest With {.Model = Model, .Input = input.ToList}
        Dim bearer = $"Bearer {ApiKey}".NoTranslate()
        Dim response = Await ResponsesUri.HttpPostAsync(Of ChatRequest, OpenAiResponse)(request, bearer)
        ' OfType skips output items that are not messages, and Single throws unless exactly one
        ' message remains.
        Dim content = ChatContent.GetContent(response.Output.OfType(Of OutputMessage).Single.Content.Select(Function(c) c.Text).JoinLines)
        Return New ChatMessage With {.Author = ChatAuthor.Assistant, .Content = content}
    End Function


    Private Iterator Function BuildInput(thread As ChatThread) As IEnumerable(Of OpenAiMessage)

        If thread.SystemMessage IsNot Nothing Then
            ' The system message is sent first, under the "developer" role.
            Dim systemContent = New OpenAiMessagePart With {.Type = "input_text", .Text = thread.SystemMessage.RawText()}
            Yield New OpenAiMessage With {.Role = "developer",
                                          .Content = {systemContent}}
        End If

        For Each message In thread.History
            Dim contentType = "input_text"
            ' The role is the lower-cased enum name, so ChatAuthor.Assistant becomes "assistant";
            ' assistant turns are earlier model output and are tagged "output_text".
            Dim role = message.Author.ToString.ToLower
            If message.Author = ChatAuthor.Assistant Then contentType = "output_text"
            Dim content = New OpenAiMessagePart With {.Type = contentType, .Text = message.RawText()}
            Yield New OpenAiMessage With {.Role = role,
                                          .Content = {content}}
        Next
    End Function

End Class
