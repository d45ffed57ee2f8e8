' HTTP download helpers added to Uri, in a blocking HttpClient path and an async path driven by
' HttpClientOptions. Both download paths record each request in SessionInformation and stop that
' entry when the request ends, whatever its outcome. The blocking path wraps every failure in
' DownloadingException with the URI and message; the async path does the same for everything but
' SydadexWebException. In the blocking path, credentials come from an explicit argument or from
' Globals.CredentialsProvider keyed by host, and default credentials are used when neither gives
' any. When a DownloadProgress is supplied, the body is streamed in 8 KB blocks so progress can be
' reported and timing logged; otherwise the whole body is read at once.
Imports System.IO
Imports System.Net.Http
Imports System.Runtime.CompilerServices

Public Module ExtensionesDeUri

    <Extension>
    Public Sub SetCredentials(wc As Net.WebClient, uri As Uri)

        ' Credentials are looked up by host only; when none are registered, the WebClient falls
        ' back to default credentials instead of sending none.
        Dim cred = ActualCredentials(uri)
        If cred Is Nothing Then
            wc.UseDefaultCredentials = True
        Else
            wc.Credentials = cred
        End If

    End Sub

    <Extension>
    Public Function DownloadBytes(uri As Uri, timeout As TimeSpan) As Byte()
        ' CInt rounds the millisecond total to an integer, so 1.5 seconds becomes 1500; a zero
        ' span means no explicit timeout.
        Return DownloadBytes(uri, CInt(timeout.TotalMilliseconds))
    End Function

    <Extension>
    Public Function DownloadBytes(uri As Uri) As Byte()
        ' A zero timeout with no progress keeps HttpClient's default timeout and buffers the body
        ' in a single read.
        Return DownloadBytes(uri, 0, CType(Nothing, DownloadProgress))
    End Function

    <Extension>
    Public Function DownloadBytes(uri As Uri, msTimeout As Integer) As Byte()
        Return DownloadBytes(uri, msTimeout, CType(Nothing, DownloadProgress))
    End Function

    <Extension>
    Public Function DownloadBytes(uri As Uri, progress As DownloadProgress) As Byte()
        Return DownloadBytes(uri, 0, progress)
    End Function

    <Extension>
    Public Function DownloadBytes(uri As Uri, msTimeout As Integer, progress As DownloadProgress) As Byte()

        Dim t0 = DateTime.Now
        ' Without progress the body is buffered before the response comes back; with progress only
        ' the headers are awaited, so the body can be read in blocks below.
        Dim completionOption = If(progress Is Nothing, Net.Http.HttpCompletionOption.ResponseContentRead, Net.Http.HttpCompletionOption.ResponseHeadersRead)

        If progress IsNot Nothing Then progress.WriteLog($"Inicio descarga {uri.ToString}")

        Dim response = GetResponse(uri, msTimeout, completionOption)

        ' GetResponse returns non-success responses without throwing, so the status is checked
        ' here and response.Exception is thrown.
        If Not response.IsSuccessStatusCode Then
            Throw response.Exception
        End If

        If progress Is Nothing Then
            Return response.Content.ReadAsByteArrayAsync().Result
        Else

            ' Content-Length may be absent, leaving ContentLength Nothing; the download still goes
            ' ahead.
            progress.ContentLength = response.Content.Headers.ContentLength
            If progress IsNot Nothing Then progress.WriteLog($"Descargada cabecera HTTP (Content-Length={progress.ContentLength}) ({t0.MilisecondsElapsed()} ms.)")

            ' The clock restarts here so the logged download time and rate leave out the wait for
            ' headers.
            t0 = DateTime.Now
            Using contentStream = response.Content.ReadAsStreamAsync().Result

                Using mem = New MemoryStream()

                    Dim totalbytesread As Long = 0
                    Dim buffersiz As Integer = 8192

                    Dim buffer(buffersiz - 1) As Byte
                    Dim bytesread As Integer = -1
                    ' The loop ends on the first zero-byte read, which still goes through Write
                    ' and Report without changing the total. For example, a 20000-byte body can
                    ' arrive as reads of 8192, 8192, 3616 and 0 bytes, since each read returns at
                    ' most 8192.
                    While bytesread <> 0
                        bytesread = contentStream.Read(buffer, 0, buffer.Length)
                        mem.Write(buffer, 0, bytesread)

                        totalbytesread += bytesread
                        progress.Report(totalbytesread)

                    End While

                    ' Megabytes use 1024*1024, so 3145728 bytes logs as 3.0 Mb; the rate divides
                    ' that figure by the elapsed seconds rounded to two decimals.
                    Dim mb = totalbytesread.Divide(1024.0 * 1024.0)
                    If progress IsNot Nothing Then progress.WriteLog($"Descarga finalizada ({mb.Round(1)} Mb.)")
                    If progress IsNot Nothing Then progress.WriteLog($"Tiempo descarga: {t0.SecondsElapsed(2).Round(1)} s. ({mb.Divide(t0.SecondsElapsed(2)).Round(2)} Mb/s)")

                    Return mem.ToArray

                End Using

            End Using

        End If

    End Function

    <Extension>
    Public Function GetResponseOnlyHeaders(uri As Uri, Optional credentials As Net.ICredentials = Nothing) As Net.Http.HttpResponseMessage
        ' Only the headers are awaited, so callers such as DownloadSize can inspect Content-Length
        ' without buffering the body.
        Return GetResponse(uri, 0, Net.Http.HttpCompletionOption.ResponseHeadersRead, credentials)
    End Function

    <Extension>
    Public Function GetResponse(uri As Uri, credentials As Net.ICredentials) As Net.Http.HttpResponseMessage
        Return GetResponse(uri, 0, credentials)
    End Function

    <Extension>
    Public Function GetResponse(uri As Uri, Optional msTimeout As Integer = 0, Optional credentials As Net.ICredentials = Nothing) As Net.Http.HttpResponseMessage
        Return GetResponse(uri, msTimeout, Net.Http.HttpCompletionOption.ResponseContentRead, credentials)
    End Function

    <Extension>
    Public Function GetResponse(uri As Uri, msTimeout As Integer, completionOption As Net.Http.HttpCompletionOption, Optional credentials As Net.ICredentials = Nothing) As Net.Http.HttpResponseMessage

        Try

            ' An explicit credentials argument wins; otherwise the per-host lookup is used.
            If credentials Is Nothing Then
                credentials = ActualCredentials(uri)
            End If

            'usar este patrón para evitar que se queden conexiones colgadas
            'ver https://stackoverflow.com/questions/48293231/why-are-my-httpclient-connections-sticking-around-on-net-core
            Using clientHandler As New Net.Http.HttpClientHandler With {.Credentials = credentials}

                ' Default credentials are switched on only when neither source supplied
                ' credentials.
                clientHandler.UseDefaultCredentials = (clientHandler.Credentials Is Nothing)

                Using http As New Net.Http.HttpClient(clientHandler)

                    ' Zero leaves HttpClient's default timeout in place; any other value is taken
                    ' as milliseconds.
                    If msTimeout <> 0 Then
                        http.Timeout = New TimeSpan(0, 0, 0, 0, msTimeout)
                    End If

                    http.DefaultRequestHeaders.UserAgent.ParseAdd("Sydadex")

                    ' The session entry is stopped in Finally, so it is closed on success and on
                    ' failure alike.
                    Dim sessionInfo = SessionInformation.Add(New UriDownloadedInformation(uri))
                    Try

                        ' This blocks on the task through Result. ResponseContentRead waits for
                        ' the whole body, while ResponseHeadersRead waits only for the headers.
                        Dim response = http.GetAsync(uri.ToString, completionOption).Result

                        Return response

                    Catch ex As Exception
                        ' Whatever is thrown here, including the exception picked by
                        ' RelevantException, is caught by the outer handler and wrapped again in
                        ' DownloadingException.
                        Throw ex.RelevantException()
                    Finally
                        sessionInfo.Stop()
                    End Try
                End Using

            End Using

        Catch ex As Exception
            Throw New DownloadingException($"Ha ocurrido un problema al descargar '{uri.ToString}' ({ex.Message})", ex)
        End Try

    End Function

    <Extension>
    Public Function ActualCredentials(uri As Uri) As Net.NetworkCredential

        ' When CredentialsProvider is Nothing, the null-conditional yields Nothing, which If
        ' treats as false, so the result is Nothing. Port and path play no part in the key.
        If Globals.CredentialsProvider?.ContainsKey(uri.Host) Then
            Return Globals.CredentialsProvider(uri.Host)
        Else
            Return Nothing
        End If

    End Function

    <Extension>
    Public Function DownloadSize(uri As Uri) As Long
        ' A missing Content-Length is reported as 0, so 0 cannot tell an empty body from an
        ' unknown size.
        Dim length = GetResponseOnlyHeaders(uri).Content.Headers.ContentLength
        If length.HasValue Then
            Return length.Value
        Else
            Return 0
        End If
    End Function


    <Extension>
    Public Function DownloadString(uri As Uri, Optional msTimeout As Integer = 0) As String
        ' This uses the blocking path without progress, so the body is buffered and the status
        ' checked before GetString decodes the bytes.
        Return DownloadBytes(uri, msTimeout).GetString()
    End Function

    <Extension>
    Public Function DownloadStringAnonymously(uri As Uri, Optional msTimeout As Integer = 0) As String
        ' Unlike the other downloads, this goes through WebClientWithTimeout and does not call
        ' ActualCredentials, SetCredentials or SessionInformation here.
        Dim wc As New WebClientWithTimeout(msTimeout)
        Return wc.DownloadString(uri)
    End Function

    <Extension>
    Public Function TrySydadexDeserialize(Of T)(uri As Uri) As T

        ' Any failure, whether in the download, the status check or deserialization, is swallowed
        ' and Nothing is returned, which for a value type T means its default value.
        Try
            Return DownloadString(uri).SydadexDeserialize(Of T)()
        Catch ex As Exception
        End Try

        Return Nothing

    End Function

    <Extension>
    Public Function TryStatusCode(uri As Uri) As Net.HttpStatusCode
        ' ServiceUnavailable is passed to [Try] as the value to use when StatusCode fails, for
        ' example on a timeout or an unreachable host.
        Return [Try](Of Net.HttpStatusCode)(Function() StatusCode(uri), Net.HttpStatusCode.ServiceUnavailable)
    End Function

    <Extension>
    Public Function StatusCode(uri As Uri) As Net.HttpStatusCode

        Const msTimeOut = 2 * 1000

        ' A HEAD request asks only for status and headers. With HttpWebRequest, error statuses
        ' such as 404 come out of GetResponse as a WebException rather than as a returned code.
        Dim request = CType(Net.HttpWebRequest.Create(uri.ToString), Net.HttpWebRequest)
        request.Method = "HEAD"
        request.Timeout = msTimeOut

        Using response = CType(request.GetResponse(), Net.HttpWebResponse)
            Return response.StatusCode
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
        ' Resolving the relative path "/" against the URI keeps the scheme, host and port and
        ' drops the path and query, so a resource at /archivos/dato.cml on port 8080 yields the
        ' same host and port with path "/".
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

        ' Progress comes only from the options. With no options or no progress, the body is read
        ' in one call and nothing is logged.
        Dim pr As DownloadProgress = options?.DownloadProgress
        Dim startTime = Date.Now
        pr?.WriteLog($"Inicio descarga {uri.ToString}")
        ' The response is disposed when the method returns, after its body has been copied out.
        Using response = Await GetResponseAsync(uri, options).PreventDeadlocks

            If pr Is Nothing Then
                Return Await response.Content.ReadAsByteArrayAsync.PreventDeadlocks
            End If

            ' From here on pr is known to be non-null.
            pr.ContentLength = response.Content.Headers.ContentLength
            pr?.WriteLog($"Descargada cabecera HTTP (Content-Length={ pr.ContentLength }) ({ startTime.MilisecondsElapsed } ms.)")
            startTime = Date.Now
            Using origen As IO.Stream = Await response.Content.ReadAsStreamAsync.PreventDeadlocks
                Using stream As New IO.MemoryStream
                    Dim totalBytesRead As Long = 0
                    Dim buffer As Byte() = New Byte(8191) {} ' Buffer de 8KB
                    Dim bytesRead As Integer = -1
                    Do While bytesRead <> 0
                        bytesRead = origen.Read(buffer, 0, buffer.Length)
                        stream.Write(buffer, 0, bytesRead)
                        totalBytesRead += bytesRead
                        pr.Report(totalBytesRead)
                    Loop
                    ' The byte total is divided by this fixed constant only for the logged size
                    ' and rate; the returned bytes are not affected.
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

        ' ReadAsStringAsync takes the encoding from the response's content headers, unlike
        ' DownloadString, which decodes the raw bytes with GetString.
        Using response = Await GetResponseAsync(uri, options).PreventDeadlocks()
            Return Await response.Content.ReadAsStringAsync.PreventDeadlocks()
        End Using

    End Function

#End Region

#Region "Lectura bajo demanda"

    <System.Runtime.CompilerServices.Extension>
    Public Async Function ReadStreamAsync(uri As Uri, Optional options As HttpClientOptions = Nothing) As Task(Of IO.Stream)
        ' The response is handed to HttpStream and not disposed here. Because GetResponseAsync
        ' awaits only the headers, the body is read only as the returned stream is consumed.
        Return New HttpStream(Await GetResponseAsync(uri, options).PreventDeadlocks)
    End Function


#End Region


    <System.Runtime.CompilerServices.Extension>
    Public Async Function GetResponseAsync(uri As Uri, Optional options As HttpClientOptions = Nothing) As Task(Of HttpResponseMessage)

        ' A new default HttpClientOptions is used when the caller passes none.
        If options Is Nothing Then
            options = New HttpClientOptions()
        End If

        ' Per-URI options are applied before HttpClient() is called and before headers and content
        ' are taken from the options.
        options.SetCutomUriOptions(uri)

        Dim client = options.HttpClient()
        Using req As New HttpRequestMessage(options.Method, uri.ToString)
            options.AddHeaders(req)
            req.Content = options.PostContent
            Dim lo = SessionInformation.Add(New UriDownloadedInformation(uri))
            Try
                ' Only the headers are awaited, so callers read the body themselves; the
                ' cancellation token in the options can abort the send.
                Dim resp = Await client.SendAsync(req, HttpCompletionOption.ResponseHeadersRead, options.CancellationToken).PreventDeadlocks()
                ' The status is checked here, so callers only ever receive successful responses.
                resp.AssertSuccessStatusCode
                Return resp

            Catch web As SydadexWebException
                Throw
            Catch ex As Exception
                Throw New DownloadingException($"Ha ocurrido un problema al descargar '{uri}' ({ex.Message})", ex.RelevantException)
            Finally
                ' Stops the session entry whether the send succeeded or failed.
                lo.Stop()
            End Try


        End Using
    End Function


#End Region

End Module
