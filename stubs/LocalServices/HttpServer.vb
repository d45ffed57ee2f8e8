' Local replacement (stubs/LocalServices): one small HTTP server (HttpListener on 127.0.0.1) that stands for
' the outside web services the program calls, written from the callers. Each service sits under its own
' first path segment: openai/ and anthropic/ (AiService), typeform/ (TypeformService), norteren/,
' norteren-storage/ and files/ (DocumentStore), cognito/ (CognitoService), login/oauth/ (GitHub's OAuth
' desktop flow) and, for everything else, GitHub's REST API (GitHubService, also under api/v3/).
' It keeps every request it gets (Requests) and answers from what it was sent or given.
Imports System.Collections.Specialized
Imports System.IO
Imports System.Net.Sockets

''' <summary>
''' Serve reads each incoming request whole, records it as a LocalRequest in the locked request
''' list, and passes it to Dispatch. Dispatch cuts the first path segment off Path (FullPath keeps
''' the original) and hands the request to the matching service object; login/ keeps its full path,
''' and the GitHub catch-all only drops an api/v3/ prefix. The service answers with a LocalResponse,
''' whose status, content type, headers and bytes Serve writes back, and any exception before that
''' becomes a 500 whose JSON message is the exception text. Each request is served on its own task,
''' so the request list and each DocumentStore guard their collections with SyncLock. Start must run
''' before BaseUri is used, since Start is what sets the port, and Stop closes the listener, which
''' ends the accept loop.
''' </summary>
Public Class LocalRequest
    Public Property Method As String
    ''' <summary>Path below the service's segment, without leading "/" and without the query.</summary>
    Public Property Path As String
    Public Property FullPath As String
    Public Property Query As NameValueCollection
    Public Property Headers As NameValueCollection
    Public Property BodyBytes As Byte()

    Public ReadOnly Property Body As String
        Get
            Return Encoding.UTF8.GetString(BodyBytes)
        End Get
    End Property

    ''' <summary>The body as JSON, or Nothing when it is empty.</summary>
    Public Function Json() As JsonNode
        If BodyBytes.Length = 0 Then Return Nothing
        Return JsonNode.Parse(Body)
    End Function

    ''' <summary>The body as a form (application/x-www-form-urlencoded).</summary>
    Public Function Form() As NameValueCollection
        Return Web.HttpUtility.ParseQueryString(Body)
    End Function

    Public ReadOnly Property BearerToken As String
        Get
            Dim auth = Headers("Authorization")
            If auth Is Nothing Then Return Nothing
            Dim parts = auth.Split(" "c, 2)
            Return If(parts.Length = 2, parts(1), Nothing)
        End Get
    End Property

    Public Function Segments() As String()
        Return Path.Split("/"c, StringSplitOptions.RemoveEmptyEntries).Select(Function(s) Uri.UnescapeDataString(s)).ToArray
    End Function
End Class

Public Class LocalResponse
    Public Property Status As Integer = 200
    Public Property ContentType As String = "application/json; charset=utf-8"
    Public Property Body As Byte() = Array.Empty(Of Byte)()
    Public Property Headers As New Dictionary(Of String, String)

    Public Shared Function FromJson(node As JsonNode, Optional status As Integer = 200) As LocalResponse
        Return New LocalResponse With {.Status = status, .Body = Encoding.UTF8.GetBytes(If(node Is Nothing, "null", node.ToJsonString()))}
    End Function

    Public Shared Function FromText(text As String, contentType As String, Optional status As Integer = 200) As LocalResponse
        Return New LocalResponse With {.Status = status, .ContentType = contentType, .Body = Encoding.UTF8.GetBytes(text)}
    End Function

    Public Shared Function [Error](status As Integer, message As String) As LocalResponse
        Return FromJson(New JsonObject From {{"message", message}}, status)
    End Function

    Public Shared Function NotFound() As LocalResponse
        Return [Error](404, "Not Found")
    End Function

    Public Shared Function Redirect(location As String) As LocalResponse
        Dim r As New LocalResponse With {.Status = 302, .ContentType = "text/plain"}
        r.Headers("Location") = location
        Return r
    End Function

    Public Shared Function NoContent() As LocalResponse
        Return New LocalResponse With {.Status = 204}
    End Function
End Class

Public Class HttpServer
    Private Listener As HttpListener
    Private ReadOnly _Requests As New List(Of LocalRequest)

    Public ReadOnly Property Port As Integer
    Public ReadOnly Property GitHub As New GitHubService(Me)
    Public ReadOnly Property Ai As New AiService
    Public ReadOnly Property Typeform As New TypeformService(Me)
    Public ReadOnly Property Cognito As New CognitoService(Me)
    ''' <summary>The cloud service's REST routes (norteren/), its storage worker (norteren-storage/) and plain files (files/).</summary>
    Public ReadOnly Property Documents As New Dictionary(Of String, DocumentStore) From {
        {"norteren", New DocumentStore}, {"norteren-storage", New DocumentStore}, {"files", New DocumentStore}}

    ''' <summary>http://127.0.0.1:port/</summary>
    Public ReadOnly Property BaseUri As Uri
        Get
            Return New Uri($"http://127.0.0.1:{Port}/")
        End Get
    End Property

    ''' <summary>Every request received, in order.</summary>
    Public ReadOnly Property Requests As IReadOnlyList(Of LocalRequest)
        Get
            SyncLock _Requests
                Return _Requests.ToList
            End SyncLock
        End Get
    End Property

    ''' <summary>Starts on the given port, or on a free one when it is 0.</summary>
    Public Sub Start(Optional port As Integer = 0)
        If port = 0 Then port = FreePort()
        _Port = port
        Listener = New HttpListener
        Listener.Prefixes.Add($"http://127.0.0.1:{port}/")
        Listener.Start()
        Task.Run(AddressOf AcceptLoop)
    End Sub

    Public Sub [Stop]()
        Listener?.Close()
        Listener = Nothing
    End Sub

    Public Shared Function FreePort() As Integer
        Dim l As New TcpListener(IPAddress.Loopback, 0)
        l.Start()
        Dim p = CType(l.LocalEndpoint, IPEndPoint).Port
        l.Stop()
        Return p
    End Function

    Private Async Function AcceptLoop() As Task
        Dim l = Listener
        Do
            Dim context As HttpListenerContext
            Try
                context = Await l.GetContextAsync()
            Catch
                Exit Do
            End Try
            Dim unused = Task.Run(Sub() Serve(context))
        Loop
    End Function

    Private Sub Serve(context As HttpListenerContext)
        Dim response As LocalResponse
        Try
            Dim body As New MemoryStream
            context.Request.InputStream.CopyTo(body)
            Dim path = context.Request.Url.AbsolutePath.TrimStart("/"c)
            Dim req As New LocalRequest With {
                .Method = context.Request.HttpMethod, .FullPath = path, .Path = path,
                .Query = Web.HttpUtility.ParseQueryString(context.Request.Url.Query),
                .Headers = context.Request.Headers, .BodyBytes = body.ToArray}
            SyncLock _Requests
                _Requests.Add(req)
            End SyncLock
            response = Dispatch(req)
        Catch ex As Exception
            response = LocalResponse.Error(500, ex.ToString)
        End Try
        Try
            context.Response.StatusCode = response.Status
            context.Response.ContentType = response.ContentType
            For Each h In response.Headers
                context.Response.Headers(h.Key) = h.Value
            Next
            context.Response.ContentLength64 = response.Body.Length
            context.Response.OutputStream.Write(response.Body, 0, response.Body.Length)
            context.Response.Close()
        Catch ex As Exception
        End Try
    End Sub

    Private Function Dispatch(req As LocalRequest) As LocalResponse
        Dim first = req.Path.Split("/"c)(0)
        Dim rest = If(req.Path.Contains("/"), req.Path.Substring(req.Path.IndexOf("/"c) + 1), "")
        Select Case first
            Case "openai", "anthropic"
                req.Path = rest
                Return If(first = "openai", Ai.OpenAi(req), Ai.Anthropic(req))
            Case "typeform"
                req.Path = rest
                Return Typeform.Handle(req)
            Case "cognito"
                req.Path = rest
                Return Cognito.Handle(req)
            Case "norteren", "norteren-storage", "files"
                req.Path = rest
                Return Documents(first).Handle(req)
            Case "login"
                Return GitHub.OAuth(req)
            Case Else
                If req.Path.StartsWith("api/v3/") Then req.Path = req.Path.Substring(7)
                Return GitHub.Handle(req)
        End Select
    End Function
End Class

''' <summary>
''' Keeps what it is sent, by path: PUT stores the body at the path, POST to a collection stores a JSON
''' object under a new id (its "Id"/"id" when it has one), GET answers the stored body, or the JSON array of
''' the documents just below the path, DELETE removes it. Nothing stored answers 404 NotFound.
''' </summary>
Public Class DocumentStore
    Private ReadOnly Items As New Dictionary(Of String, (ContentType As String, Body As Byte()))
    Private NextId As Integer = 1

    Public Sub Put(path As String, body As String, Optional contentType As String = "application/json; charset=utf-8")
        SyncLock Items
            Items(path.Trim("/"c)) = (contentType, Encoding.UTF8.GetBytes(body))
        End SyncLock
    End Sub

    Public Function [Get](path As String) As String
        SyncLock Items
            Dim item As (ContentType As String, Body As Byte()) = Nothing
            If Items.TryGetValue(path.Trim("/"c), item) Then Return Encoding.UTF8.GetString(item.Body)
            Return Nothing
        End SyncLock
    End Function

    Public ReadOnly Property Paths As IEnumerable(Of String)
        Get
            SyncLock Items
                Return Items.Keys.ToList
            End SyncLock
        End Get
    End Property

    Public Function Handle(req As LocalRequest) As LocalResponse
        Dim path = Uri.UnescapeDataString(req.Path.Trim("/"c))
        SyncLock Items
            Select Case req.Method
                Case "PUT"
                    Items(path) = (If(req.Headers("Content-Type"), "application/octet-stream"), req.BodyBytes)
                    Return New LocalResponse With {.ContentType = Items(path).ContentType, .Body = req.BodyBytes}
                Case "POST"
                    Dim node = req.Json()
                    If TypeOf node Is JsonObject Then
                        Dim obj = node.AsObject
                        Dim idKey = If(obj.ContainsKey("Id"), "Id", If(obj.ContainsKey("id"), "id", "Id"))
                        Dim id = obj(idKey)?.ToString
                        If String.IsNullOrEmpty(id) Then
                            id = NextId.ToString : NextId += 1
                            obj(idKey) = id
                        End If
                        Dim stored = Encoding.UTF8.GetBytes(obj.ToJsonString)
                        Items(If(path = "", id, path & "/" & id)) = ("application/json; charset=utf-8", stored)
                        Return New LocalResponse With {.Body = stored}
                    End If
                    Items(path) = (If(req.Headers("Content-Type"), "application/octet-stream"), req.BodyBytes)
                    Return New LocalResponse With {.ContentType = Items(path).ContentType, .Body = req.BodyBytes}
                Case "DELETE"
                    If Not Items.Remove(path) Then Return LocalResponse.Error(404, "NotFound")
                    Return LocalResponse.FromJson(New JsonObject From {{"message", $"{path} deleted"}})
                Case Else
                    Dim item As (ContentType As String, Body As Byte()) = Nothing
                    If Items.TryGetValue(path, item) Then Return New LocalResponse With {.ContentType = item.ContentType, .Body = item.Body}
                    Dim children = Items.Where(Function(i) i.Key.StartsWith(path & "/") AndAlso Not i.Key.Substring(path.Length + 1).Contains("/")).ToList
                    If children.Count = 0 Then Return LocalResponse.Error(404, "NotFound")
                    Dim list As New JsonArray
                    For Each c In children
                        list.Add(JsonNode.Parse(c.Value.Body))
                    Next
                    Return LocalResponse.FromJson(list)
            End Select
        End SyncLock
    End Function
End Class
