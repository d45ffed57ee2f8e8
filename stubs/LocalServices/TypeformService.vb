' Local replacement (stubs/LocalServices): not Typeform. The routes of its REST API that Typeform.vb and
' BULK TYPE FORM read (me, workspaces, forms of a workspace, a form with its fields, its responses), written
' from the callers, answered from what it holds: accounts (by token), workspaces and forms it was sent
' (POST workspaces, POST forms) and responses added with AddResponse (the real service takes them from its
' form pages, which have no API).

Public Class TypeformService
    Private ReadOnly Server As HttpServer
    Private ReadOnly Lock As New Object
    Private Counter As Integer
    Private ReadOnly Accounts As New Dictionary(Of String, JsonObject)
    Private ReadOnly Workspaces As New List(Of JsonObject)
    Private ReadOnly Forms As New List(Of JsonObject)
    Private ReadOnly Responses As New Dictionary(Of String, List(Of JsonObject))

    Public Sub New(server As HttpServer)
        Me.Server = server
    End Sub

    Private Function Href(path As String) As String
        Return $"{Server.BaseUri}typeform/{path}"
    End Function

    Private Function NewId() As String
        Counter += 1
        Return $"tf{Counter:0000}"
    End Function

    ''' <summary>An account the service knows: requests must carry its token.</summary>
    Public Sub AddAccount(token As String, [alias] As String, email As String)
        SyncLock Lock
            Accounts(token) = New JsonObject From {{"account_id", NewId()}, {"alias", [alias]}, {"email", email}, {"language", "en"}}
        End SyncLock
    End Sub

    Public Function AddWorkspace(name As String) As String
        SyncLock Lock
            Return CreateWorkspace(name)
        End SyncLock
    End Function

    ''' <summary>A form in the workspace, with short-text fields of those titles. Gives the form id.</summary>
    Public Function AddForm(workspaceId As String, title As String, ParamArray fieldTitles As String()) As String
        Dim fields As New JsonArray
        For Each t In fieldTitles
            fields.Add(New JsonObject From {{"title", t}, {"type", "short_text"}})
        Next
        SyncLock Lock
            Return CreateForm(New JsonObject From {{"title", title}, {"workspace", New JsonObject From {{"href", Href($"workspaces/{workspaceId}")}}}, {"fields", fields}})
        End SyncLock
    End Function

    ''' <summary>A submitted response: the text answer of each field, by field title.</summary>
    Public Sub AddResponse(formId As String, answers As IDictionary(Of String, String))
        SyncLock Lock
            Dim form = Forms.Single(Function(f) CStr(f("id")) = formId)
            Dim list As New JsonArray
            For Each a In answers
                Dim field = form("fields").AsArray.Single(Function(f) CStr(f("title")) = a.Key)
                list.Add(New JsonObject From {
                    {"field", New JsonObject From {{"id", CStr(field("id"))}, {"type", CStr(field("type"))}, {"ref", CStr(field("ref"))}}},
                    {"type", "text"}, {"text", a.Value}})
            Next
            Dim now = DateTimeOffset.UtcNow.ToString("yyyy-MM-ddTHH:mm:ssZ")
            Responses(formId).Add(New JsonObject From {
                {"landing_id", NewId()}, {"token", NewId()}, {"response_id", NewId()}, {"landed_at", now}, {"submitted_at", now},
                {"metadata", New JsonObject From {{"platform", "other"}}}, {"answers", list}})
        End SyncLock
    End Sub

    Private Function CreateWorkspace(name As String) As String
        Dim id = NewId()
        Workspaces.Add(New JsonObject From {
            {"id", id}, {"name", name}, {"default", Workspaces.Count = 0}, {"shared", False},
            {"forms", New JsonObject From {{"count", 0}, {"href", Href($"forms?workspace_id={id}")}}},
            {"self", New JsonObject From {{"href", Href($"workspaces/{id}")}}}})
        Return id
    End Function

    Private Function CreateForm(body As JsonObject) As String
        Dim id = NewId()
        Dim fields = If(body("fields")?.AsArray, New JsonArray)
        For Each f In fields
            If f("id") Is Nothing Then f("id") = NewId()
            If f("ref") Is Nothing Then f("ref") = CStr(f("id"))
        Next
        Dim workspaceHref = If(CStr(body("workspace")?("href")), CStr(Workspaces.First()("self")("href")))
        Dim now = DateTimeOffset.UtcNow.ToString("yyyy-MM-ddTHH:mm:ssZ")
        Forms.Add(New JsonObject From {
            {"id", id}, {"title", CStr(body("title"))}, {"type", "form"}, {"created_at", now}, {"last_updated_at", now},
            {"workspace", New JsonObject From {{"href", workspaceHref}}}, {"fields", fields.DeepClone},
            {"self", New JsonObject From {{"href", Href($"forms/{id}")}}},
            {"_links", New JsonObject From {{"display", $"{Server.BaseUri}typeform/to/{id}"}}}})
        Responses(id) = New List(Of JsonObject)
        Dim ws = Workspaces.Single(Function(w) CStr(w("self")("href")) = workspaceHref)
        ws("forms")("count") = Forms.Where(Function(f) CStr(f("workspace")("href")) = workspaceHref).Count
        Return id
    End Function

    ''' <summary>
    ''' Only page and page_size are read. The real responses route also takes filters such as since,
    ''' until, before and after; here they are ignored and every response of the form is paged.
    ''' </summary>
    Private Shared Function Page(items As IEnumerable(Of JsonNode), query As Specialized.NameValueCollection) As JsonObject
        Dim size = If(query("page_size") Is Nothing, 10, CInt(query("page_size")))
        Dim number = If(query("page") Is Nothing, 1, CInt(query("page")))
        Dim all = items.ToList
        Dim array As New JsonArray
        For Each i In all.Skip((number - 1) * size).Take(size)
            array.Add(i.DeepClone)
        Next
        Return New JsonObject From {{"total_items", all.Count}, {"page_count", Math.Max(1, CInt(Math.Ceiling(all.Count / size)))}, {"items", array}}
    End Function

    Public Function Handle(req As LocalRequest) As LocalResponse
        Dim account As JsonObject = Nothing
        SyncLock Lock
            ' Any known token sees every workspace, form and response held here. The real service
            ' lists only what the account of the token can reach.
            If req.BearerToken Is Nothing OrElse Not Accounts.TryGetValue(req.BearerToken, account) Then
                Return LocalResponse.FromJson(New JsonObject From {{"code", "AUTHENTICATION_FAILED"}, {"description", "Authentication credentials not found on the Request Headers"}}, 403)
            End If
            Dim s = req.Segments
            If s.Length = 0 Then Return LocalResponse.NotFound
            Select Case s(0)
                Case "me"
                    Return LocalResponse.FromJson(account.DeepClone)
                Case "workspaces"
                    If req.Method = "POST" Then
                        Dim id = CreateWorkspace(CStr(req.Json()("name")))
                        Return LocalResponse.FromJson(Workspaces.Single(Function(w) CStr(w("id")) = id).DeepClone, 201)
                    End If
                    If s.Length = 2 Then
                        Dim ws = Workspaces.SingleOrDefault(Function(w) CStr(w("id")) = s(1))
                        Return If(ws Is Nothing, LocalResponse.NotFound, LocalResponse.FromJson(ws.DeepClone))
                    End If
                    Return LocalResponse.FromJson(Page(Workspaces, req.Query))
                Case "forms"
                    If s.Length = 1 AndAlso req.Method = "POST" Then
                        Dim id = CreateForm(req.Json.AsObject)
                        Return LocalResponse.FromJson(Forms.Single(Function(f) CStr(f("id")) = id).DeepClone, 201)
                    End If
                    If s.Length = 1 Then
                        Dim workspace = req.Query("workspace_id")
                        Dim items = Forms.Where(Function(f) workspace Is Nothing OrElse CStr(f("workspace")("href")).EndsWith($"/workspaces/{workspace}")).
                            Select(Function(f) CType(New JsonObject From {
                                {"id", CStr(f("id"))}, {"title", CStr(f("title"))}, {"last_updated_at", CStr(f("last_updated_at"))},
                                {"created_at", CStr(f("created_at"))}, {"self", f("self").DeepClone}, {"_links", f("_links").DeepClone}}, JsonNode))
                        Return LocalResponse.FromJson(Page(items, req.Query))
                    End If
                    Dim form = Forms.SingleOrDefault(Function(f) CStr(f("id")) = s(1))
                    If form Is Nothing Then Return LocalResponse.NotFound
                    ' Any method other than POST on a form, PUT and DELETE included, is answered
                    ' here as a GET. The real API updates or deletes the form.
                    If s.Length = 2 Then Return LocalResponse.FromJson(form.DeepClone)
                    If s(2) = "responses" Then Return LocalResponse.FromJson(Page(Responses(s(1)), req.Query))
            End Select
            Return LocalResponse.NotFound
        End SyncLock
    End Function
End Class
