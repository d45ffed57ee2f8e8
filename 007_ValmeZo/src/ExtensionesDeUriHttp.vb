Imports System.IO
Imports System.Net.Http
Imports Sydadex.Sql
Imports System.Net.Sockets
Imports System.Runtime.CompilerServices


Public Module ExtensionesDeUriHttp

    <Extension>
    Public Function HttpGet(Of T)(uri As Uri, Optional authHeader As String = Nothing) As T
        Return HttpGetAsync(Of T)(uri, authHeader).SyncResult

    End Function

    ''' <summary>
    ''' Debido al problema con la doble codificación en los backslash en el codificador de Microsoft,
    ''' se ha implementado uno propio en las extensiones de string. AdditionalPathEscapped
    ''' </summary>
    <Extension>
    Public Function DownloadString(uri As Uri, authHeader As String) As String
        Dim options As New HttpClientOptions With {.AuthorizationHeader = authHeader}
        Return uri.DownloadStringAsync(options).SyncResult

    End Function

    ''' <summary>
    ''' Debido al problema con la doble codificación en los backslash en el codificador de Microsoft,
    ''' se ha implementado uno propio en las extensiones de string. AdditionalPathEscapped
    ''' No compatible con linux, las URI deben ser siempre absolutas
    ''' </summary>
    <Extension>
    Public Function DownloadString(uri As Uri, Optional options As HttpClientOptions = Nothing) As String
        Try
            Return uri.DownloadStringAsync(options).SyncResult

        Catch ex As Exception

            Throw


        End Try
    End Function

    <Extension>
    Public Function TryDownloadStringFromServer(uri As Uri, method As HttpMethod) As String
        Return [Try](Function() uri.DownloadStringFromServer(method), Nothing)

    End Function
    ''' <summary>
    '''  Se crea una funciÓn específica de descarga porque copnvine controlar algunos parámetrois del servidor
    ''' </summary>
    <Extension>
    Public Function DownloadStringFromServer(uri As Uri, method As HttpMethod, Optional postContent As String = Nothing, Optional timeout As Integer = 0) As String
        ' When there is no current token the header is Nothing and the request is sent without
        ' authorization.
        Dim authHeader As String = WebToken.Current?.AuthorizationHeader

        ' This compares references, so only the shared HttpMethod.Get instance takes the GET
        ' branch. Every other method, including PUT and DELETE, is sent as a POST.
        If method Is HttpMethod.Get Then
            ' The timeout only reaches the GET branch. The POST branch goes through HttpPost,
            ' which takes no timeout, so that argument is dropped there.
            Dim options As New HttpClientOptions With {.AuthorizationHeader = authHeader, .Method = HttpMethod.Get, .Timeout = TimeSpan.FromSeconds(timeout)}
            Return uri.DownloadString(options)
        Else
            Dim content = postContent.ToStringContent(MimeType.Json)
            Return uri.HttpPost(content, authHeader)
        End If

    End Function


    ''' <summary>
    ''' Descarga un datatable desde un servidor web externo
    ''' postContent será la respuesta serializada a enviar al destino
    ''' </summary>
    <Extension>
    Public Function DownloadDataTable(uri As Uri, req As ExecutionAction, engine As EngineContext) As DataTable
        Return uri.DownloadDataTable(HttpMethod.Post, req, engine)

    End Function


    ''' <summary>
    ''' En a common podemos tener uri fichero y http, por lo que en este caso no ponemos options y no se añadwe authorización
    ''' </summary>
    <Extension>
    Public Function DownloadDataTable(uri As Uri) As DataTable
        Dim postContent As String = Nothing

        Dim tmp As String

        Try
            ' Even though this overload builds no options, the request still carries the current
            ' WebToken's authorization header when one exists. It is sent as a GET with a timeout
            ' of 0.
            tmp = uri.DownloadStringFromServer(HttpMethod.Get, postContent, 0)

        Catch ex As CronoWebException
            Throw
        Catch ex As Exception
            Throw New CronoException(String.Format(Language.Literals.CouldNotAccessToParameter, uri.ToString), ex, False)

        End Try

        Dim tb = tmp.ToDataTable
        ' The schema property is cleared so it does not describe a source other than this
        ' download.
        tb.SetExtendedProperty(Of DataTable)(TableExtendeProperties.TableSchema, Nothing)
        ' The rows and extended properties are committed, so change tracking starts from the
        ' downloaded state and the table is not reported as modified.
        tb.AcceptChanges()

        Return tb

    End Function

    ''' <summary>
    ''' En a common podemos tener uri fichero y http, por lo que en este caso no ponemos options y no se añadwe authorización
    ''' </summary>
    <Extension>
    Private Function DownloadDataTable(uri As Uri, method As HttpMethod, req As ExecutionAction, engine As EngineContext) As DataTable
        Dim postContent As String = Nothing

        Dim tmp As String

        Try
            ' Serialization sits inside the Try, so a request that fails to serialize is also
            ' wrapped with the URI in the message.
            postContent = JsonSerialize(New QueryRequest(req, engine))
            ' A missing engine or a missing engine timeout both become 0.
            Dim timeout As Integer = (engine?.Timeout).ZeroIfNull
            tmp = uri.DownloadStringFromServer(method, postContent, timeout)

        Catch ex As CronoWebException
            Throw
        Catch ex As Exception
            Throw New CronoException(String.Format(Language.Literals.CouldNotAccessToParameter, uri.ToString), ex, False)

        End Try

        Dim tb = tmp.ToDataTable
        tb.SetExtendedProperty(Of DataTable)(TableExtendeProperties.TableSchema, Nothing)
        tb.SetExtendedProperty(TableExtendeProperties.RenreVo, req.RenreVo)
        Dim maxRows = req.MaxRows(engine)
        ' Partial only when more rows arrive than the limit allows. With a limit of 100, receiving
        ' 101 rows sets it true and exactly 100 leaves it false. With no limit it is always false.
        Dim hasPartialResults As Boolean = maxRows.HasValue AndAlso tb.Rows.Count > maxRows.Value

        tb.SetExtendedProperty(TableExtendeProperties.PartialResults, hasPartialResults)
        tb.AcceptChanges()

        Return tb

    End Function

    ''' <summary>
    ''' Descarga a fichero
    ''' </summary>
    <Extension>
    <DebuggerStepThrough>
    Public Sub DownloadTo(uri As Uri, file As FileInfo, Optional progress As DownloadProgress = Nothing)
        Dim options As New HttpClientOptions With {.DownloadProgress = progress}
        Dim br As Byte() = uri.DownloadBytes(options)

        ' The whole response is held in memory before writing. If the download throws, the file is
        ' never touched.
        file.WriteAllBytes(br)

        ' The log line is written only after the file has been saved.
        If progress IsNot Nothing Then
            progress.WriteLog(String.Format(Language.Literals.DownloadedParameter, file.FullName))
        End If

    End Sub

    <Extension>
    <DebuggerStepThrough>
    Public Sub DownloadTo(uri As Uri, file As FileInfo, timeout As TimeSpan)
        Dim br As Byte() = uri.DownloadBytes(timeout)
        file.WriteAllBytes(br)

    End Sub

    <Extension>
        Public Function DownloadBytes(uri As Uri, timeout As TimeSpan) As Byte()
        Dim options As New HttpClientOptions With {.Timeout = timeout}
        Return uri.DownloadBytes(options)

    End Function

    <Extension>
    Public Function DownloadBytes(uri As Uri, Optional options As HttpClientOptions = Nothing) As Byte()
        Return uri.DownloadBytesAsync(options).SyncResult

    End Function

    ''' <summary>Status of the answer to a request with these options (UriLocation.StatusCode): a failing status throws, as every download.</summary>
    <Extension>
    Public Function StatusCode(uri As Uri, options As HttpClientOptions) As Net.HttpStatusCode
        Using response = uri.GetResponseAsync(options).SyncResult
            Return response.StatusCode
        End Using
    End Function

    ''' <summary>
    ''' Función incoherente en servidores, solo la debe usar el cliente
    ''' </summary>
    <Extension>
    Public Function DownloadInTempDirectory(uri As Uri) As FileInfo
        ' The destination is taken from the URI itself, and the same FileInfo is returned to the
        ' caller.
        Dim fi = uri.LocalFile

        Call uri.ToFileLocation.CopyToFile(fi)

        Return fi

    End Function

    <Extension>
    Public Function HttpDelete(uri As Uri, Optional authHeader As String = Nothing) As String
        Dim options As New HttpClientOptions With {.AuthorizationHeader = authHeader, .Method = HttpMethod.Delete}
        Return uri.DownloadString(options)

    End Function

    <Extension>
    Public Function HttpPut(uri As Uri, content As String, Optional mime As MimeType = MimeType.Json, Optional authHeader As String = Nothing) As String
        ' The body is wrapped with the given MIME type, JSON unless stated.
        Dim options As New HttpClientOptions With {.AuthorizationHeader = authHeader, .PostContent = content.ToStringContent(mime), .Method = HttpMethod.Put}

        Return uri.DownloadString(options)

    End Function

    <Extension>
    Public Function HttpPost(uri As Uri, content As String, Optional mime As MimeType = MimeType.Json, Optional authHeader As String = Nothing) As String
        Dim net = content.ToStringContent(mime)
        Return uri.HttpPost(net, authHeader)

    End Function

    <Extension>
    Public Function HttpPost(uri As Uri, content As HttpContent, Optional authHeader As String = Nothing) As String
        Return uri.HttpPostAsync(content, authHeader).SyncResult

    End Function

    <Extension>
    Public Function CronoDeserialize(Of T)(uri As Uri) As T
        ' This is sent as a GET carrying the current user's token with a timeout of 0.
        Dim str As String = uri.DownloadStringFromServer(HttpMethod.Get)
        Return str.CronoDeserialize(Of T)

    End Function

    ''' <summary>
    ''' Mejora de nombre de función para el acceso web en servicios
    ''' Sin usar redireccionamiento, equivalente a Apache
    ''' No compatible con linux, la url debe ser absoluta
    ''' </summary>
    <Extension>
    Public Async Function HttpGetAsync(Of T)(uri As Uri, Optional authHeader As String = Nothing) As Task(Of T)
        Dim options As New HttpClientOptions With {.AuthorizationHeader = authHeader}
        Return Await uri.HttpRequestAsync(Of T)(options).PreventDeadLocks

    End Function

    <Extension>
    Public Function ReadStream(url As Uri, options As HttpClientOptions) As Stream
        Return url.ReadStreamAsync(options).SyncResult


    End Function

    <Extension>
    Public Async Function HttpPostAsync(uri As Uri, content As HttpContent, Optional authHeader As String = Nothing) As Task(Of String)
        Dim options As New HttpClientOptions With {.AuthorizationHeader = authHeader, .PostContent = content, .Method = HttpMethod.Post}

        Return Await uri.DownloadStringAsync(options).PreventDeadLocks

    End Function

    <Extension>
    Public Async Function HttpPostAsync(Of T1, T)(uri As Uri, content As T1, additionalHeaders As Dictionary(Of String, String)) As Task(Of T)
        Dim options As New HttpClientOptions With {.AdditionalHeaders = additionalHeaders}
        Return Await uri.HttpPostAsync(Of T1, T)(content, options).PreventDeadLocks

    End Function

    <Extension>
    Public Async Function HttpPostAsync(Of T1, T)(uri As Uri, content As T1, Optional authHeader As String = Nothing) As Task(Of T)
        Dim options As New HttpClientOptions With {.AuthorizationHeader = authHeader}
        Return Await uri.HttpPostAsync(Of T1, T)(content, options).PreventDeadLocks

    End Function

    <DebuggerStepThrough>
    <Extension>
    Private Async Function HttpPostAsync(Of T1, T)(uri As Uri, content As T1, options As HttpClientOptions) As Task(Of T)
        ' This writes into the options it receives. Both public overloads build a fresh instance,
        ' so no caller's options are changed.
        options.Method = HttpMethod.Post
        ' When content is Nothing, no body is sent.
        options.PostContent = content?.ToHttpContent
        Return Await uri.HttpRequestAsync(Of T)(options).PreventDeadLocks

    End Function

    ''' <summary>
    ''' Tengo en cuenta uri con nombre de dominio, ahora http, pero en el futuro puedo flexibilizar al añadir un scheme
    ''' </summary>
    <Extension>
    Public Async Function HttpRequestAsync(Of T)(url As Uri, options As HttpClientOptions) As Task(Of T)
        Dim str As String = Await url.DownloadStringAsync(options).PreventDeadLocks
        Return str.JsonDeserialize(Of T)

    End Function

End Module
