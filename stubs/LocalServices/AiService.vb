' Local replacement (stubs/LocalServices): a plain stand-in for the AI assistant services, written from the
' callers (OpenAiClient: POST v1/responses; AnthropicClient: POST v1/messages; AIAssistant/AssistantAI with
' AIThread/ThreadAI: the threads/runs routes under v1). It checks the key headers the real services require
' and answers with the text of the last user message it was sent (an echo), so the request the code builds
' and its handling of the reply can be tested. It keeps the requests (Received) and the threads.

Public Class AiService
    Private ReadOnly Lock As New Object
    Private Counter As Integer
    Private ReadOnly Threads As New Dictionary(Of String, JsonArray)
    Private ReadOnly Runs As New Dictionary(Of String, JsonObject)

    ''' <summary>The JSON bodies of the chat requests received (responses and messages routes), in order.</summary>
    Public ReadOnly Property Received As New List(Of JsonNode)

    Private Function NewId(prefix As String) As String
        Counter += 1
        Return $"{prefix}_{Counter}"
    End Function

    Private Shared Function Now() As Long
        Return DateTimeOffset.UtcNow.ToUnixTimeSeconds
    End Function

    ''' <summary>Routes below openai/: v1/responses and v1/threads...</summary>
    Public Function OpenAi(req As LocalRequest) As LocalResponse
        ' Only the presence of a bearer token is checked, so any value passes; OpenAI rejects an
        ' invalid key.
        If req.BearerToken Is Nothing Then Return LocalResponse.Error(401, "Missing bearer authentication in header")
        Dim s = req.Segments
        If s.Length < 2 OrElse s(0) <> "v1" Then Return LocalResponse.NotFound
        SyncLock Lock
            If s(1) = "responses" AndAlso req.Method = "POST" Then
                Dim body = req.Json
                Received.Add(body)
                Dim lastUser = body("input")?.AsArray.LastOrDefault(Function(m) CStr(m("role")) = "user")
                Dim text = CStr(lastUser?("content")?.AsArray.LastOrDefault?("text"))
                Return LocalResponse.FromJson(New JsonObject From {
                    {"id", NewId("resp")}, {"object", "response"}, {"created_at", Now()}, {"status", "completed"},
                    {"model", CStr(body("model"))},
                    {"output", New JsonArray(New JsonObject From {
                        {"type", "message"}, {"id", NewId("msg")}, {"status", "completed"}, {"role", "assistant"},
                        {"content", New JsonArray(New JsonObject From {{"type", "output_text"}, {"text", text}, {"annotations", New JsonArray}})}})}})
            End If
            If s(1) <> "threads" Then Return LocalResponse.NotFound
            If req.Headers("openai-beta") <> "assistants=v2" Then Return LocalResponse.Error(400, "The v1 Assistants API has been deprecated: send the header 'OpenAI-Beta: assistants=v2'.")
            ' POST threads
            If s.Length = 2 AndAlso req.Method = "POST" Then
                Dim id = NewId("thread")
                Threads(id) = New JsonArray
                Return LocalResponse.FromJson(New JsonObject From {{"id", id}, {"object", "thread"}, {"created_at", Now()}})
            End If
            Dim messages As JsonArray = Nothing
            If Not Threads.TryGetValue(s(2), messages) Then Return LocalResponse.Error(404, $"No thread found with id '{s(2)}'.")
            If s.Length = 4 AndAlso s(3) = "messages" Then
                If req.Method = "POST" Then
                    Dim body = req.Json
                    Dim message = ThreadMessage(s(2), CStr(body("role")), CStr(body("content")?.AsArray.FirstOrDefault?("text")))
                    messages.Add(message)
                    Return LocalResponse.FromJson(message.DeepClone)
                End If
                ' Messages come back oldest first and without paging fields, while the OpenAI list
                ' defaults to newest first.
                Return LocalResponse.FromJson(New JsonObject From {{"object", "list"}, {"data", messages.DeepClone}})
            End If
            If s.Length >= 4 AndAlso s(3) = "runs" Then
                If req.Method = "POST" AndAlso s.Length = 4 Then
                    Dim run As New JsonObject From {
                        {"id", NewId("run")}, {"object", "thread.run"}, {"thread_id", s(2)}, {"status", "in_progress"},
                        {"assistant_id", CStr(req.Json()("assistant_id"))}, {"created_at", Now()}}
                    Runs(CStr(run("id"))) = run
                    Return LocalResponse.FromJson(run.DeepClone)
                End If
                Dim found As JsonObject = Nothing
                If s.Length < 5 OrElse Not Runs.TryGetValue(s(4), found) Then Return LocalResponse.NotFound
                ' The run ends on the first poll: the assistant answers the last user message of the thread.
                If CStr(found("status")) = "in_progress" Then
                    Dim lastUser = messages.LastOrDefault(Function(m) CStr(m("role")) = "user")
                    Dim text = CStr(lastUser?("content")?.AsArray.FirstOrDefault?("text")?("value"))
                    messages.Add(ThreadMessage(s(2), "assistant", text, CStr(found("assistant_id"))))
                    found("status") = "completed"
                    found("completed_at") = Now()
                End If
                Return LocalResponse.FromJson(found.DeepClone)
            End If
            Return LocalResponse.NotFound
        End SyncLock
    End Function

    Private Function ThreadMessage(threadId As String, role As String, text As String, Optional assistantId As String = Nothing) As JsonObject
        ' Here created_at is Unix seconds times 1000 plus the id counter (second 1000 with counter
        ' 7 gives 1000007), not the plain Unix seconds that OpenAI returns.
        Return New JsonObject From {
            {"id", NewId("msg")}, {"object", "thread.message"}, {"created_at", Now() * 1000 + Counter}, {"thread_id", threadId},
            {"role", role}, {"assistant_id", assistantId},
            {"content", New JsonArray(New JsonObject From {{"type", "text"}, {"text", New JsonObject From {{"value", text}, {"annotations", New JsonArray}}}})}}
    End Function

    ''' <summary>Route below anthropic/: v1/messages.</summary>
    Public Function Anthropic(req As LocalRequest) As LocalResponse
        If req.Path.Trim("/"c) <> "v1/messages" OrElse req.Method <> "POST" Then Return LocalResponse.NotFound
        ' Any x-api-key value passes; the Anthropic API rejects an invalid one with 401.
        If req.Headers("x-api-key") Is Nothing Then Return LocalResponse.FromJson(AnthropicError("authentication_error", "x-api-key header is required"), 401)
        If req.Headers("anthropic-version") Is Nothing Then Return LocalResponse.FromJson(AnthropicError("invalid_request_error", "anthropic-version: header is required"), 400)
        SyncLock Lock
            Dim body = req.Json
            Received.Add(body)
            If body("max_tokens") Is Nothing Then Return LocalResponse.FromJson(AnthropicError("invalid_request_error", "max_tokens: Field required"), 400)
            Dim lastUser = body("messages")?.AsArray.LastOrDefault(Function(m) CStr(m("role")) = "user")
            Dim text = CStr(lastUser?("content")?.AsArray.LastOrDefault?("text"))
            ' The reply has no usage or stop_sequence fields, which Anthropic's message responses
            ' include.
            Return LocalResponse.FromJson(New JsonObject From {
                {"id", NewId("msg")}, {"type", "message"}, {"role", "assistant"}, {"model", CStr(body("model"))},
                {"content", New JsonArray(New JsonObject From {{"type", "text"}, {"text", text}})},
                {"stop_reason", "end_turn"}})
        End SyncLock
    End Function

    Private Shared Function AnthropicError(type As String, message As String) As JsonObject
        Return New JsonObject From {{"type", "error"}, {"error", New JsonObject From {{"type", type}, {"message", message}}}}
    End Function
End Class
