' Works on one conversation thread, identified by Id, using the headers of the assistant client it
' was created from. AddMessageAsync appends user text to the thread. RunAsync starts a run and
' polls it once per second until it finishes. It then reads the thread's messages and attaches the
' newest assistant reply to the returned run.
Imports Sydadex.Sql

Public Class AIThread
    Inherits AIRest

    Public Property Id As String

    Public Sub New(threadId As String, client As AIAssistant)
        Id = threadId
        ' Assigns the client's dictionary reference, so this thread sends the same header entries
        ' as the client.
        Headers = client.Headers
    End Sub

    Public Async Function AddMessageAsync(message As String) As Task
        Dim req As New AddMessageRequest With {.role = "user", .content = {New With {.type = "text", .text = message}}}
        Await HttpPost(Of AddMessageRequest, AddMessageResponse)($"threads/{Id}/messages", req, Language.Literals.ProblemAddingMessage).PreventDeadLocks
    End Function

    Friend Async Function RunAsync(assistantId As String) As Task(Of RunResponse)
        Dim req As New RunRequest With {.assistant_id = assistantId}
        Dim run As RunResponse = Await HttpPost(Of RunRequest, RunResponse)($"threads/{Id}/runs", req, Language.Literals.ProblemExecuting).PreventDeadLocks
        Dim runId As String = run.Id
        Dim status As String = run.Status.EmptyIfNull

        ' Only "completed" or "failed" ends polling. Any other value, including the empty string a
        ' Nothing status becomes, triggers another one-second wait and fetch.
        Do Until status.IsIn("completed", "failed")

            Await Task.Delay(1000)

            run = Await HttpGet(Of RunResponse)($"threads/{Id}/runs/{runId}", Language.Literals.ProblemWaitingForCompletion).PreventDeadLocks
            status = run.Status.EmptyIfNull
        Loop

        If status = "failed" Then
            ' Uses the last error's message when present, otherwise just "Failed: ".
            Throw New Exception($"Failed: {run.Last_error?.Message}".NoTranslate)
        End If

        Dim messages As AssistantMessageList = Await HttpGet(Of AssistantMessageList)($"threads/{Id}/messages", Language.Literals.ProblemGettingTheResponse).PreventDeadLocks
        ' Picks the assistant message with the latest Created_at, or Nothing if the thread has
        ' none.
        run.Message = messages.Data.Where(Function(msg) msg.Role = "assistant").OrderByDescending(Function(msg) msg.Created_at).FirstOrDefault

        Return run
    End Function
End Class
