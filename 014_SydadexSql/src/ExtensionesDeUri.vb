Imports System.Net
Imports System.Net.Http
Imports System.Threading

Public Module ExtensionesDeUri

    <System.Runtime.CompilerServices.Extension>
    Friend Function DownloadString(uri As Uri) As String
        ' Synchronous wrapper over DownloadStringAsync with default options, so no custom headers,
        ' method, body or progress can be passed.
        Return DownloadStringAsync(uri).SyncResult
    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Function ActualCredentials(uri As Uri) As NetworkCredential
        ' With no provider the null-conditional gives Nothing, which If treats as False. The
        ' lookup uses only the host, so scheme, port and path make no difference.
        If Globals.CredentialsProvider?.ContainsKey(uri.Host) Then
            Return Globals.CredentialsProvider(uri.Host)
        End If
        Return Nothing

    End Function

    ''' <summary>
    ''' Obtiene el tmaño total del contenido de la URI
    ''' </summary>
    ''' <param name="uri"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.Runtime.CompilerServices.Extension>
    Public Function DownloadSize(uri As Uri) As Long
        Using resp = GetResponseAsync(uri).SyncResult
            ' Only the headers are read before the response is disposed. A missing Content-Length
            ' gives 0, so 0 means either unknown or empty.
            Return If(resp.Content.Headers.ContentLength, 0)
        End Using
    End Function

    ''' <summary>
    ''' Obtiene la consulta al servicio expresada en la URL. Si la consulta resulta en un error, se devuelve un valor predeterminado del tipo
    ''' </summary>
    ''' <typeparam name="T"></typeparam>
    ''' <param name="uri"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.Runtime.CompilerServices.Extension>
    Public Function TrySydadexDeserialize(Of T)(uri As Uri) As T
        Try
            Return DownloadString(uri).SydadexDeserialize(Of T)()
        Catch ex As Exception
            ' Any failure, whether network, HTTP status or deserialization, returns Nothing, which
            ' is the default of T (for example 0 for numeric T).
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Obtiene el statuscode de la solicitud http hecha a la uri. Si no la url no responde, se devuelve un codigo SerivceUnavailable
    ''' </summary>
    ''' <param name="uri"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.Runtime.CompilerServices.Extension>
    Public Function TryStatusCode(uri As Uri) As HttpStatusCode
        ' Any failure is reported as ServiceUnavailable, the same value as a real 503.
        Return CoreModule.Try(Function() uri.StatusCode, HttpStatusCode.ServiceUnavailable)
    End Function

    ''' <summary>
    ''' Obtiene el status code de la solicitus http hecha a la url
    ''' </summary>
    ''' <param name="uri"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.Runtime.CompilerServices.Extension>
    Public Function StatusCode(uri As Uri, Optional allowAutoredirect As Boolean = True) As HttpStatusCode
        ' This path skips GetResponseAsync: no options, credentials or session record, and a
        ' non-success status is returned instead of thrown. With allowAutoredirect False, a 3xx
        ' code comes back as is.
        Dim handler As New HttpClientHandler
        handler.AllowAutoRedirect = allowAutoredirect
        Using client As New Net.Http.HttpClient(handler)
            Using response = client.GetAsync(uri.ToString, HttpCompletionOption.ResponseHeadersRead).Result
                Return response.StatusCode
            End Using
        End Using

    End Function

    ''' <summary>
    ''' Obtiene la URI base del sitio al que refiere un determinado recurso (por ejemplo: tal url es miserver.com/archivos/carpeta/dato.cml, entonces 'miserver.com' es la uri base)
    ''' </summary>
    ''' <param name="uri"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.Runtime.CompilerServices.Extension>
    Public Function BaseUri(uri As Uri) As Uri
        Return New Uri(uri, "/")
    End Function

#Region "Http"


#Region "Descarga (datos descargados en memoria)"

    ''' <summary>
    ''' Descarga de forma asincronica el contenido de la URI en memoria. Se puede parametrizar el tipo de solicitud http a realizar (Post, Del, Get, Put)
    ''' y agregar una serie de encabezados
    ''' </summary>
    ''' <param name="options"></param>
    ''' <param name="uri"></param>
    ''' <remarks></remarks>
    <System.Runtime.CompilerServices.Extension>
    Public Async Function DownloadBytesAsync(uri As Uri, Optional options As HttpClientOptions = Nothing) As Task(Of Byte())

        Dim pr As DownloadProgress = options?.DownloadProgress
        Dim startTime = Date.Now
        pr?.WriteLog($"Inicio descarga {uri.ToString}")
        Using response = Await GetResponseAsync(uri, options).PreventDeadlocks

            If pr Is Nothing Then
                Return Await response.Content.ReadAsByteArrayAsync.PreventDeadlocks
            End If

            pr.ContentLength = response.Content.Headers.ContentLength
            pr?.WriteLog($"Descargada cabecera HTTP (Content-Length={ pr.ContentLength }) ({ startTime.MilisecondsElapsed } ms.)")
            ' The timer is reset so the rate below covers only the body, not the headers.
            startTime = Date.Now
            Using origen As IO.Stream = Await response.Content.ReadAsStreamAsync.PreventDeadlocks
                Using stream As New IO.MemoryStream
                    Dim totalBytesRead As Long = 0
                    Dim buffer As Byte() = New Byte(8191) {} ' Buffer de 8KB
                    Dim bytesRead As Integer = -1
                    ' The loop ends when Read returns 0. That last pass writes nothing and reports
                    ' the same total again.
                    Do While bytesRead <> 0
                        bytesRead = origen.Read(buffer, 0, buffer.Length)
                        stream.Write(buffer, 0, bytesRead)
                        totalBytesRead += bytesRead
                        pr.Report(totalBytesRead)
                    Loop
                    Dim mbRead = totalBytesRead.Divide(1038336.0)
                    pr?.WriteLog($"Descarga finalizada ({ mbRead.RoundDouble(1) } Mb.)")
                    pr?.WriteLog($"Tiempo descarga: { startTime.SecondsElapsed(2).RoundDouble(1)} s. ({ Divide(mbRead, startTime.SecondsElapsed(2)).RoundDouble(2) } Mb/s)")
                    Return stream.ToArray

                End Using
            End Using
        End Using

    End Function


    ''' <summary>
    ''' Descarga el contenido de la URI de forma asincronica y lo interpreta como un String.
    ''' </summary>
    ''' <param name="uri"></param>
    ''' <param name="options"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.Runtime.CompilerServices.Extension>
    Public Async Function DownloadStringAsync(uri As Uri, Optional options As HttpClientOptions = Nothing) As Task(Of String)

        Using response = Await GetResponseAsync(uri, options).PreventDeadlocks()
            Return Await response.Content.ReadAsStringAsync.PreventDeadlocks()
        End Using

    End Function

#End Region

#Region "Lectura bajo demanda"

    <System.Runtime.CompilerServices.Extension>
    Public Async Function ReadStreamAsync(uri As Uri, Optional options As HttpClientOptions = Nothing) As Task(Of IO.Stream)
        ' The response is not disposed here. It is handed to HttpStream, which is what the caller
        ' receives.
        Return New HttpStream(Await GetResponseAsync(uri, options).PreventDeadlocks)
    End Function


#End Region


    <System.Runtime.CompilerServices.Extension>
    Public Async Function GetResponseAsync(uri As Uri, Optional options As HttpClientOptions = Nothing) As Task(Of HttpResponseMessage)

        If options Is Nothing Then
            options = New HttpClientOptions()
        End If

        options.SetCutomUriOptions(uri)

        Dim client = options.HttpClient()
        ' Disposing the request also disposes its Content, so a PostContent instance cannot be
        ' sent twice.
        Using req As New HttpRequestMessage(options.Method, uri.ToString)
            options.AddHeaders(req)
            req.Content = options.PostContent
            Dim lo = SessionInformation.Add(New UriDownloadedInformation(uri))
            Try
                ' ResponseHeadersRead returns once the headers arrive, and the body is still
                ' unread. The caller owns the returned response and must keep it undisposed until
                ' the body is consumed.
                Dim resp = Await client.SendAsync(req, HttpCompletionOption.ResponseHeadersRead, options.CancellationToken).PreventDeadlocks()
                resp.AssertSuccessStatusCode
                Return resp

            Catch web As SydadexWebException
                Throw
            Catch ex As Exception
                ' Every other exception, including cancellation, is wrapped with the URI in the
                ' message.
                Throw New DownloadingException($"Ha ocurrido un problema al descargar '{uri}' ({ex.Message})", ex.RelevantException)
            Finally
                ' Runs on both success and failure, so the session entry is always closed.
                lo.Stop()
            End Try


        End Using
    End Function


#End Region

End Module
