' Drives one conversation thread on an assistant REST service with the request headers taken from
' the AssistantAI client. AddMessageAsync posts user text to the thread. RunAsync starts a run for
' an assistant, polls it every second until it reports completed, and then returns the newest
' assistant reply.
Imports Sydadex.Sql

Public Class ThreadAI
    Inherits RestAI

    Public Property Id As String

    Sub New(threadId As String, client As AssistantAI)
        Id = threadId
        Headers = client.Headers
    End Sub

    Public Async Function AddMessageAsync(message As String) As Task
        Dim req = New AddMessageRequest With _
            {
               .role = "user",
               .content = {New With {.type = "text", .text = message}}
            }
        Await HttpPost(Of AddMessageRequest, AddMessageResponse)($"threads/{Id}/messages", req, "Problema al añadir mensaje.")

    End Function

    Public Async Function RunAsync(assistantId As String) As Task(Of String)
        Dim req = New RunRequest With
            {
                .assistant_id = assistantId
            }

        ' Crear run
        Dim runResponse = Await HttpPost(Of RunRequest, RunResponse)($"threads/{Id}/runs", req, "Problema al ejecutar.")
        Dim runId = runResponse.id

        ' Esperar finalización
        Do While runResponse.status.EmptyIfNull <> "completed"
            Await Task.Delay(1000)
            runResponse = Await HttpGet(Of RunResponse)($"threads/{Id}/runs/{runId}", "Problema esperando la finalización.")
        Loop

        ' Obtener respuesta
        Dim messages = Await HttpGet(Of AssistantMessageList)($"threads/{Id}/messages", "Problema al obtener la respuesta.")
        Dim content = (From msg In messages.data Where msg.role = "assistant" Order By msg.created_at Descending Select msgContent = msg.content).FirstOrDefault
        ' Returns Nothing when there is no assistant message, the message has no content, or its
        ' first part has no text.
        Return content?.FirstOrDefault?.text?.value

    End Function

End Class
