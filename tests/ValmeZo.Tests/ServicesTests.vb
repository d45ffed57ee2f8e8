' Runs ValmeZo's mail, AI assistant, API authentication, file store, sign-in and remote-service
' code against local HTTP and SMTP servers and asserts on what those servers record. The shared
' fields start both servers when the type initializes, and StartWeb points each address
' environment variable at a route on the HTTP server. Tests then drive the product code and read
' the recorded requests, messages or documents, picking the latest match with LastRequest or a
' Last filter. The server records build up over the whole run, so each test filters by a value
' only it produces.
Imports System.IO
Imports System.Net.Http
Imports LocalServices
Imports Microsoft.IdentityModel.Tokens
Imports ValmeZo
Imports Sydadex.Sql

''' <summary>
''' ValmeZo's jobs that talk to outside servers, run against the local replacements of stubs/LocalServices,
''' reached through the address settings. The servers start once per run, before the settings are first
''' read (Uris keeps them for the process: the tests that use those check they point at this machine).
''' </summary>
Public Class ServicesTests

    ''' <summary>
    ''' Shared field initializers run before the Shared Sub New body, so the address variables are
    ''' already set when any test in this class first reaches Uris.
    ''' </summary>
    Private Shared ReadOnly Server As HttpServer = StartWeb()
    Private Shared ReadOnly Smtp As New SmtpServer

    ''' <summary>
    ''' Runs once per process, before the first test of the class uses Server or Smtp.
    ''' </summary>
    Shared Sub New()
        Smtp.Start()
        ' Loads DralaZa, so the PostgreSQL provider marked there is among the concrete DataProvider types.
        Dim providers = GetType(DralaZa.DataProviderPostgreSql).Assembly
    End Sub

    Private Shared Function StartWeb() As HttpServer
        Dim s As New HttpServer
        s.Start()
        Dim base = s.BaseUri.ToString
        For Each setting In {("GITHUB_API_URL", base), ("GITHUB_OAUTH_URL", base & "login/oauth/"),
                             ("OPENAI_API_URL", base & "openai/v1"), ("ANTHROPIC_API_URL", base & "anthropic/v1"),
                             ("AI_INSTRUCTIONS_URL", base & "files/instructions.md"), ("TYPEFORM_API_URL", base & "typeform/"),
                             ("NORTEREN_API_URL", base & "norteren/"), ("NORTEREN_STORAGE_URL", base & "norteren-storage/"),
                             ("COGNITO_IDP_URL", base & "cognito/idp"), ("COGNITO_AUTH_URL", base & "cognito/auth/")}
            Environment.SetEnvironmentVariable(setting.Item1, setting.Item2)
        Next
        Return s
    End Function

    ''' <summary>
    ''' Returns the most recent recorded request whose path starts with the prefix, which is the one
    ''' the calling test just caused. Enumerable.Last throws when no request matches, so a missing
    ''' call fails the test.
    ''' </summary>
    Private Shared Function LastRequest(pathStart As String) As LocalRequest
        Return Server.Requests.Last(Function(r) r.FullPath.StartsWith(pathStart))
    End Function

#Region "Mail"
    <Fact>
    Public Sub MailAccountTest_SendsTheTestMessageToTheAccountUser()
        ' With credentials set the client authenticates, and the server records the user, which
        ' the Last filter below relies on.
        Dim account As New MailConfiguration With {.Host = "127.0.0.1", .Port = Smtp.Port, .Username = "ops@example.test", .Password = "secret"}

        Dim result = account.TestSmtpAccount()

        ' TestSmtpAccount reports success through its message text, so the assertion compares
        ' against the localized literal.
        Assert.Equal(Language.Literals.AllAccountDataCorrectlyEvaluated, result.Message)
        Dim sent = Smtp.Messages.Last(Function(m) m.AuthenticatedUser = "ops@example.test")
        Assert.Equal("Test email", sent.Subject)
        Assert.Equal({"ops@example.test"}, sent.To)
        ' Trim ignores any line breaks the transfer added around the body.
        Assert.Equal("Test email body", sent.Body.Trim)
    End Sub

    <Fact>
    Public Sub DistributionListMail_ArrivesWithItsAttachment()
        ' Under tests the action builds its mails but does not send them (CurrentDomain.IsTesting): the mail it
        ' builds goes through the account's client, as the action sends it.
        Dim report = Path.Combine(Directory.CreateTempSubdirectory("mail-").FullName, "report.csv")
        ' The CRLF is kept in the file so that the byte-for-byte comparison of the attachment
        ' below also checks line endings.
        File.WriteAllText(report, "a;b" & vbCrLf & "1;2")
        Dim action As New SendMailDistributionListAction With {
            .From = "etl@example.test".ToExpression(Of String), .Subject = "Informe".ToExpression(Of String),
            .[To] = "ana@example.test".ToExpression(Of String), .Body = "Adjunto el informe".ToExpression(Of String),
            .Attachment = report.ToExpression(Of String)}
        ' A row from a table with no columns gives CreateMail the row argument it needs; every
        ' expression here is a constant, so none of them reads a column.
        Dim row = New DataTable().Rows.Add()
        Dim account As New MailConfiguration With {.Host = "127.0.0.1", .Port = Smtp.Port}

        account.SmtpClient.Send(action.CreateMail(row, New EngineContext))

        Dim sent = Smtp.Messages.Last(Function(m) m.Subject = "Informe")
        Assert.Equal({"ana@example.test"}, sent.Recipients)
        Assert.Equal("etl@example.test", sent.From)
        Assert.Equal("Adjunto el informe", sent.Body.Trim)
        ' Single also asserts that exactly one attachment arrived; Key is its file name and Value
        ' its raw bytes.
        Dim attachment = sent.Attachments.Single
        Assert.Equal("report.csv", attachment.Key)
        Assert.Equal("a;b" & vbCrLf & "1;2", Text.Encoding.UTF8.GetString(attachment.Value))
    End Sub

    <Fact>
    Public Sub SendMail_SendsFromTheConfiguredAccountWithItsAttachment()
        ' Under tests the action builds its mail but does not send it: the configured account's client sends it.
        Dim report = Path.Combine(Directory.CreateTempSubdirectory("mail-").FullName, "resumen.txt")
        File.WriteAllText(report, "12 filas")
        ' Sets the process-wide account that the action reads, so its FromAddress becomes the
        ' sender asserted below; the setting stays for the rest of the run.
        Config.Common.MailAccount = New MailConfiguration With {.Host = "127.0.0.1", .Port = Smtp.Port, .FromAddress = "jobs@example.test", .DisplayName = "Jobs"}
        Dim action As New SendMailAction With {.Subject = "Carga diaria".ToExpression(Of String), .ToAddresses = {"ana@example.test"},
            .CcAddresses = {"luis@example.test"}, .Content = "Terminada".ToExpression(Of String), .Attachments = {report}}

        action.Invoke(New EngineContext)
        ' SentMessage holds the message that Invoke built.
        Config.Common.MailAccount.SmtpClient.Send(action.SentMessage)

        Dim sent = Smtp.Messages.Last(Function(m) m.Subject = "Carga diaria")
        Assert.Equal("jobs@example.test", sent.From)
        ' To and Cc both end up as envelope recipients in no guaranteed order, so both sides are
        ' sorted before comparing.
        Assert.Equal({"ana@example.test", "luis@example.test"}, sent.Recipients.OrderBy(Function(r) r))
        Assert.Equal("Terminada", sent.Body.Trim)
        Assert.Equal("resumen.txt", sent.Attachments.Single.Key)
    End Sub

    <Fact>
    Public Sub MarkdownMail_TakesItsAddressesFromTheYamlAndItsBodyFromTheMarkdown()
        Dim dir = Directory.CreateTempSubdirectory("mdmail-")
        File.WriteAllText(Path.Combine(dir.FullName, "datos.csv"), "a;b")
        Dim mail = New FileInfo(Path.Combine(dir.FullName, "aviso.md"))
        ' The file opens with a block of YAML between two "---" lines that holds the subject,
        ' sender, recipient and a one-item list with the quoted absolute path of the attachment.
        ' The Markdown body follows it.
        File.WriteAllText(mail.FullName, "---" & vbLf & "Subject: Aviso semanal" & vbLf & "From: jobs@example.test" & vbLf &
                          "To: ana@example.test" & vbLf & $"Attachments: [""{Path.Combine(dir.FullName, "datos.csv")}""]" & vbLf &
                          "---" & vbLf & "# Resumen" & vbLf & vbLf & "Todo **correcto**." & vbLf)
        ' The check must pass before MarkdownMail is read, so the file is recognized from its
        ' front matter.
        Assert.True(mail.IsMarkdownMail)

        Dim account As New MailConfiguration With {.Host = "127.0.0.1", .Port = Smtp.Port}
        account.SmtpClient.Send(mail.MarkdownMail)

        Dim sent = Smtp.Messages.Last(Function(m) m.Subject = "Aviso semanal")
        Assert.Equal("jobs@example.test", sent.From)
        Assert.Equal({"ana@example.test"}, sent.Recipients)
        ' Contains rather than Equal, because the rendered HTML body holds more than the bold span
        ' converted from **correcto**.
        Assert.Contains("<strong>correcto</strong>", sent.Body)
        Assert.Equal("datos.csv", sent.Attachments.Single.Key)
    End Sub
#End Region

#Region "AI assistant"
    ''' <summary>
    ''' One case per provider: the model that provider sends by default and the route its request
    ''' reaches on the local server.
    ''' </summary>
    <Theory>
    <InlineData(AiProvider.OpenAI, "gpt-4.1", "openai/v1/responses")>
    <InlineData(AiProvider.Anthropic, "claude-sonnet-4-6", "anthropic/v1/messages")>
    Public Sub ChatAssistant_SendsTheThreadAndKeepsTheReply(provider As AiProvider, model As String, route As String)
        ' The key is derived from the model so that each case can check its own authentication
        ' header.
        Dim assistant As New ChatAssistant With {.Provider = provider, .ApiKey = "key-" & model}
        Dim thread = assistant.CreateThread()

        assistant.SendUserMessage(thread, "¿cuántas ventas?").GetAwaiter.GetResult()

        Dim request = LastRequest(route)
        Dim body = request.Json
        Assert.Equal(model, CStr(body("model")))
        ' The providers differ in how they pass the key: a Bearer Authorization header for OpenAI
        ' and an x-api-key header for Anthropic. Their bodies are checked with different fields as
        ' well.
        If provider = AiProvider.OpenAI Then
            Assert.Equal("Bearer key-" & model, request.Headers("Authorization"))
            Assert.Equal("user", CStr(body("input")(0)("role")))
        Else
            Assert.Equal("key-" & model, request.Headers("x-api-key"))
            Assert.Equal(4096, CInt(body("max_tokens")))
        End If
        ' Two entries: the user's prompt, then the reply. The expected reply text is the prompt
        ' itself, as the local endpoint returns it.
        Assert.Equal(2, thread.History.Count)
        Assert.Equal(ChatAuthor.Assistant, thread.History.Last.Author)
        Assert.Equal("¿cuántas ventas?", thread.History.Last.RawText)
    End Sub

    <Fact>
    Public Sub AssistantThread_RunsAndReadsTheAssistantAnswer()
        ' Uris keeps its values for the whole process, so this guard shows the calls below go to
        ' the local server.
        Assert.Equal("127.0.0.1", Uris.OpenAIUri.Host)
        Dim assistant As New AIAssistant
        Dim thread = assistant.CreateThread().GetAwaiter.GetResult()

        ' ProcessResponse = False leaves the reply untouched, so RawMessage can be compared with
        ' the prompt.
        Dim run = assistant.GetResponse(New PromptRequest With {.ThreadId = thread.Id, .Prompt = "hola", .ProcessResponse = False}).GetAwaiter.GetResult()

        Assert.Equal("completed", run.Status)
        Assert.Equal("hola", run.RawMessage)
        ' Thread requests must carry the assistants=v2 beta header.
        Assert.Equal("assistants=v2", LastRequest("openai/v1/threads").Headers("openai-beta"))
    End Sub
#End Region

#Region "API service"
    <Fact>
    Public Sub ApiService_AnswersOnlyRequestsWithATokenSignedByItsIssuer()
        ' The issuer publishes its discovery document and key set; the test signs the tokens.
        Dim issuer As New Uri(Server.BaseUri, "files/issuer")
        ' Only the public half of key is published in the key set; forger signs tokens that claim
        ' the same key id but carry a signature the set cannot verify.
        Using key = Security.Cryptography.RSA.Create(2048), forger = Security.Cryptography.RSA.Create(2048)
            Dim p = key.ExportParameters(False)
            Server.Documents("files").Put("issuer/.well-known/openid-configuration",
                $"{{""issuer"":""{issuer}"",""jwks_uri"":""{issuer}/jwks.json""}}")
            ' The kid k1 matches the KeyId that Token puts in each token's header, so the
            ' validator selects this key for both real and forged tokens.
            Server.Documents("files").Put("issuer/jwks.json",
                $"{{""keys"":[{{""kty"":""RSA"",""use"":""sig"",""alg"":""RS256"",""kid"":""k1"",""n"":""{Base64UrlEncoder.Encode(p.Modulus)}"",""e"":""{Base64UrlEncoder.Encode(p.Exponent)}""}}]}}")
            Dim api As New ApiService With {.AuthenticationConfiguration = New OauthConfiguration With {.IssuerUrl = issuer},
                                            .Endpoints = New List(Of Endpoint) From {New Endpoint With {.Path = "ventas"}}}

            ' Returns only the status code that the service gives for a request to "ventas"
            ' carrying the given Authorization value.
            Dim answer = Function(token As String) api.GetResponse(New EngineContext With {
                .Request = New ApiRequest("ventas") With {.AuthorizationToken = token}}).StatusCode

            ' A valid token reaches the endpoint, which has no response statement: nothing found.
            Assert.Equal(Net.HttpStatusCode.NotFound, answer("Bearer " & Token(issuer.ToString, key)))
            ' Rejected cases: a forged signature, a correct signature from an issuer other than
            ' the configured one, and no token at all.
            Assert.Equal(Net.HttpStatusCode.Unauthorized, answer("Bearer " & Token(issuer.ToString, forger)))
            Assert.Equal(Net.HttpStatusCode.Unauthorized, answer("Bearer " & Token("http://127.0.0.1/other", key)))
            Assert.Equal(Net.HttpStatusCode.Unauthorized, answer(Nothing))
            ' An unknown path gets 404 even without a token, so route matching comes before the
            ' token check.
            Assert.Equal(Net.HttpStatusCode.NotFound, api.GetResponse(New EngineContext With {.Request = New ApiRequest("compras")}).StatusCode)
        End Using
    End Sub

    ''' <summary>
    ''' Builds a compact JWT with the given issuer, a sub claim and a five-minute expiry, signed
    ''' RS256 with whichever RSA key is passed and always labeled kid k1.
    ''' </summary>
    Private Shared Function Token(issuer As String, key As Security.Cryptography.RSA) As String
        Dim handler As New IdentityModel.Tokens.Jwt.JwtSecurityTokenHandler
        Return handler.WriteToken(handler.CreateToken(New SecurityTokenDescriptor With {
            .Issuer = issuer, .Expires = Date.UtcNow.AddMinutes(5),
            .Subject = New Security.Claims.ClaimsIdentity({New Security.Claims.Claim("sub", "ana")}),
            .SigningCredentials = New SigningCredentials(New RsaSecurityKey(key) With {.KeyId = "k1"}, SecurityAlgorithms.RsaSha256)}))
    End Function
#End Region

#Region "AWS (the local moto server .ci/run starts)"
    ''' <summary>
    ''' The SDK goes to AWS_ENDPOINT_URL: the local moto server (its .ci/run port when the setting is missing).
    ''' </summary>
    Private Shared Function UseMoto() As String
        ' Existing settings are kept; only missing ones get the local defaults.
        If Environment.GetEnvironmentVariable("AWS_ENDPOINT_URL") Is Nothing Then Environment.SetEnvironmentVariable("AWS_ENDPOINT_URL", "http://127.0.0.1:54330")
        For Each setting In {("AWS_ACCESS_KEY_ID", "test"), ("AWS_SECRET_ACCESS_KEY", "test"), ("AWS_REGION", "us-east-1")}
            If Environment.GetEnvironmentVariable(setting.Item1) Is Nothing Then Environment.SetEnvironmentVariable(setting.Item1, setting.Item2)
        Next
        Dim endpoint = Environment.GetEnvironmentVariable("AWS_ENDPOINT_URL")
        ' Stops the test before any call could reach a non-local endpoint.
        Assert.StartsWith("http://127.0.0.1:", endpoint)
        Return endpoint
    End Function

    <Fact>
    Public Sub AmazonFileStore_WritesAndReadsAFileInItsBucket()
        UseMoto()
        ' Eight hex characters of a new GUID give each run its own bucket, so runs against the
        ' same server do not collide.
        Dim bucket = $"vzapi-{Guid.NewGuid.ToString("N").Substring(0, 8)}"
        ' ForcePathStyle puts the bucket name in the URL path rather than the host name, which a
        ' single local endpoint needs.
        Using s3 As New Amazon.S3.AmazonS3Client(New Amazon.S3.AmazonS3Config With {.ServiceURL = Environment.GetEnvironmentVariable("AWS_ENDPOINT_URL"), .ForcePathStyle = True})
            s3.PutBucketAsync(bucket).GetAwaiter.GetResult()
        End Using
        ' The location names the bucket and the jobs prefix under which the store reads and
        ' writes.
        Dim store As New AmazonFileStore With {.Name = "informes", .Location = $"s3://{bucket}/jobs"}

        Dim dir = store.DirectoryLocation(New EngineContext)
        dir.CombineFile("resumen.txt").WriteText("12 filas")

        ' Reads through a fresh DirectoryLocation, so the text comes back from the bucket rather
        ' than from the first object.
        Assert.Equal("12 filas", store.DirectoryLocation(New EngineContext).CombineFile("resumen.txt").ReadAllText)
        ' The bucket is new, so the file just written is its only path.
        Assert.Contains("resumen.txt", dir.GetAllPaths.Single)
    End Sub
#End Region

#Region "GitHub, Typeform, cloud service, sign-in"
    <Fact>
    Public Sub Gist_ReadsTheGistByItsCode()
        Assert.Equal("127.0.0.1", Uris.GistApi.Host)
        Using http As New HttpClient
            http.DefaultRequestHeaders.Authorization = New Headers.AuthenticationHeaderValue("Bearer", "t")
            ' Creates the gist directly on the local server and takes its id from the JSON reply,
            ' so Gist is tested only on reading.
            Dim created = http.PostAsync(New Uri(Server.BaseUri, "gists"), New StringContent(
                "{""description"":""job log"",""public"":false,""files"":{""log.txt"":{""content"":""ok""}}}")).GetAwaiter.GetResult
            Dim id = Text.Json.JsonDocument.Parse(created.Content.ReadAsStringAsync.GetAwaiter.GetResult).RootElement.GetProperty("id").GetString

            Dim gist As New Gist(id)

            Assert.Equal(id, gist.Id)
            Assert.Equal("job log", gist.Description)
            Assert.Equal("log.txt", gist.Files.Single.Filename)
            ' Same shows that GetFile returns the instance already held in Files rather than a new
            ' one.
            Assert.Same(gist.Files.Single, gist.GetFile("log.txt"))
        End Using
    End Sub

    <Fact>
    Public Sub GithubDesktopLogin_GetsTheTokenForTheCodeOfTheCallback()
        Assert.Equal("127.0.0.1", GithubOAuthClient.GithubLoginOAuthUri.Host)
        Dim client As New GithubOAuthClient("client-1", "secret-1")
        ' Must come before Authenticate, which opens the sign-in page through xdg-open.
        UseTestBrowser()
        ' The returned task completes only once the local callback receives the code.
        Dim login = DesktopOAuthFlow.Authenticate(client)

        ' The test is the browser: the sign-in page sends it back to the local callback with a code.
        Using browser As New HttpClient
            ' Requesting the login page follows the server's redirect to the callback, because
            ' HttpClient follows redirects by default, and that completes the login.
            browser.GetAsync(client.LoginUri).GetAwaiter.GetResult()
        End Using
        Dim token = login.GetAwaiter.GetResult()

        Assert.Contains(token, Server.GitHub.Tokens)
        ' The code exchange is posted as a form that carries the client's id and secret.
        Dim exchange = LastRequest("login/oauth/access_token").Form
        Assert.Equal("client-1", exchange("client_id"))
        Assert.Equal("secret-1", exchange("client_secret"))
    End Sub

    ''' <summary>
    ''' The desktop sign-in opens the sign-in page in the system's browser (xdg-open): a no-op one stands in, and
    ''' the test does what the browser does.
    ''' </summary>
    Private Shared Sub UseTestBrowser()
        ' Writes a shell script that exits 0 without doing anything. File.SetUnixFileMode is not
        ' supported on Windows, so this helper runs only on Unix-like systems.
        Dim dir = Directory.CreateTempSubdirectory("browser-")
        Dim opener = Path.Combine(dir.FullName, "xdg-open")
        File.WriteAllText(opener, "#!/bin/sh" & vbLf & "exit 0" & vbLf)
        File.SetUnixFileMode(opener, UnixFileMode.UserRead Or UnixFileMode.UserWrite Or UnixFileMode.UserExecute)
        ' Prepended so that this xdg-open is found first; the PATH change lasts for the rest of
        ' the process.
        Environment.SetEnvironmentVariable("PATH", dir.FullName & Path.PathSeparator & Environment.GetEnvironmentVariable("PATH"))
    End Sub

    <Fact>
    Public Sub BulkTypeForm_ReadsWorkspacesFormsFieldsAndResponses()
        Server.Typeform.AddAccount("tf-token", "ana", "ana@example.test")
        Dim workspace = Server.Typeform.AddWorkspace("Encuestas")
        ' Two questions give the form two fields, hence the two Fields rows expected below.
        Dim form = Server.Typeform.AddForm(workspace, "Satisfacción", "Nombre", "Opinión")
        Server.Typeform.AddResponse(form, New Dictionary(Of String, String) From {{"Nombre", "Luis"}, {"Opinión", "Bien"}})

        Dim ds = New BulkTypeFormAction With {.Token = "tf-token"}.FullDataset()

        Assert.Equal("typeform", ds.DataSetName)
        Assert.Equal(1, ds.Tables("Workspaces").Rows.Count)
        Assert.Equal(1, ds.Tables("Forms").Rows.Count)
        Assert.Equal(2, ds.Tables("Fields").Rows.Count)
        ' Four tables: workspaces, forms, fields and, at index 3, the responses, which holds the
        ' one response added above.
        Assert.Equal(4, ds.Tables.Count)
        Assert.Equal(1, ds.Tables(3).Rows.Count)
        Assert.False(New Typeform("another-token").IsValidToken)
    End Sub

    <Fact>
    Public Sub NorterenProjectToken_IsValidOnlyWhenTheServiceKnowsIt()
        Assert.Equal("127.0.0.1", Uris.ApiNorterenUri.Host)
        ' Only tok-1 is registered, so the service knows tok-1 and not tok-2.
        Server.Documents("norteren").Put("project/validate-token/tok-1", "{""Name"":""Ventas""}")

        Dim known = NorterenClient.ValidateProjectToken("tok-1")
        Dim unknown = NorterenClient.ValidateProjectToken("tok-2")

        Assert.Equal(Sydadex.Sql.MessageStyle.Success, known.Style)
        Assert.Contains("Ventas", known.Message)
        ' The unknown token comes back as a result carrying the exception, not as a thrown one.
        Assert.IsType(Of InvalidNorterenTokenException)(unknown.Exception)
    End Sub

    <Fact>
    Public Sub PublishNorteren_PostsTheRowsOfItsQueryAsEvents()
        ' Uses BACKEND_PG when it is set, otherwise a local PostgreSQL default.
        Dim cs As New Npgsql.NpgsqlConnectionStringBuilder(If(Environment.GetEnvironmentVariable("BACKEND_PG"), "Host=127.0.0.1;Port=54329;Username=postgres;Database=postgres"))
        Dim pg As New DataSourcePostgreSql With {.Name = "pg", .Host = cs.Host, .Port = cs.Port, .Username = cs.Username, .Database = cs.Database}
        ' A random suffix keeps parallel or repeated runs from sharing a table.
        Dim table = $"vzs_events_{Guid.NewGuid.ToString("N").Substring(0, 8)}"
        Using cn As New Npgsql.NpgsqlConnection(cs.ConnectionString)
            cn.Open()
            Using cmd As New Npgsql.NpgsqlCommand($"create table {table} (eventcode varchar(10), name varchar(50), errormessage varchar(50)); insert into {table} values ('E1', 'Carga diaria', 'sin filas')", cn)
                cmd.ExecuteNonQuery()
            End Using
            ' Finally drops the table even when the action or an assertion fails.
            Try
                ' The column aliases give each selected column the name of an event property, and
                ' the posted JSON shows those names.
                Dim action As New PublishNorterenAction With {.SecretKey = "sk-1",
                    .Data = $"SELECT eventcode AS EventCode, name AS Name, errormessage AS ErrorMessage FROM {table}".ToSydadexConsulta}

                action.Invoke(New EngineContext With {.Connection = pg})

                Dim body = LastRequest("norteren").Json
                Assert.Equal("sk-1", CStr(body("SecretKey")))
                ' One table row gives exactly one event, which Single checks.
                Dim ev = body("Events").AsArray.Single
                Assert.Equal("E1", CStr(ev("EventCode")))
                Assert.Equal("Carga diaria", CStr(ev("Name")))
                Assert.Equal("sin filas", CStr(ev("ErrorMessage")))
            Finally
                Using drop As New Npgsql.NpgsqlCommand($"drop table if exists {table}", cn)
                    drop.ExecuteNonQuery()
                End Using
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub NorterenStorage_PutsTheJsonWithTheWorkerKey()
        Assert.Equal("127.0.0.1", Uris.NorterenStorageWorker.Host)
        ' Save sends the JSON to the storage route; the server keeps it under the same key, which
        ' the next line reads back.
        NorterenStorage.Save("projects/p1/home.json", "{""a"":1}")

        Assert.Equal("{""a"":1}", Server.Documents("norteren-storage").Get("projects/p1/home.json"))
        Assert.StartsWith("Bearer ", LastRequest("norteren-storage/").Headers("Authorization"))
    End Sub

    <Fact>
    Public Sub CognitoLogin_GivesATokenThePoolValidatesAndRefreshes()
        Dim pool As New CognitoUserPool("norteren", "eu-west-1_TEST")
        ' The callback address only has to appear in the redirect; the test reads the code from
        ' the redirect itself.
        Dim client As New DesktopCognitoApplicationClient(pool) With {.ClientId = "desk", .LoginCallback = New Uri("http://localhost:34020/")}
        Dim code As String
        ' With redirects off, the sign-in answer stays a redirect whose Location query carries the
        ' authorization code.
        Using browser As New HttpClient(New HttpClientHandler With {.AllowAutoRedirect = False})
            Dim answer = browser.GetAsync(client.LoginUri).GetAwaiter.GetResult()
            code = System.Web.HttpUtility.ParseQueryString(answer.Headers.Location.Query)("code")
        End Using

        Dim token = client.GetTokenFromCodeAsync(code).GetAwaiter.GetResult()
        ' Refresh returns a new token from the refresh token of the first one, checked with the
        ' client's own IsValid.
        Dim refreshed = client.Refresh(token.RefreshToken)

        Assert.True(pool.IsValid(token.AccessToken))
        Assert.Equal(Server.Cognito.Email, pool.GetMail(token.AccessToken))
        Assert.True(client.IsValid(refreshed))
        ' Appending a character breaks the signature, so the pool must reject the altered token.
        Assert.False(pool.IsValid(token.AccessToken & "x"))
    End Sub
#End Region

End Class
