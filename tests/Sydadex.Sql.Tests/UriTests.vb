' Starts an HttpListener on the loopback address for each test instance and serves it from a
' background loop. The constructor finds a free port, starts the listener and starts the loop.
' Dispose closes the listener, which makes GetContext throw and so ends the loop. Against this
' listener the tests check that a SQL Server file data source downloads its file, and that
' DownloadStringAsync sends the option headers and throws SydadexWebException on a 404.
Imports System.IO
Imports System.Net
Imports Sydadex.Sql

''' <summary>
''' Downloads through ExtensionesDeUri, against a listener on this machine.
''' </summary>
Public Class UriTests
    Implements IDisposable

    Private ReadOnly Listener As New HttpListener
    Private ReadOnly BaseUri As Uri

    Public Sub New()
        ' Binding to port 0 makes the system pick a free port. The probe is stopped so the
        ' HttpListener can bind that port.
        Dim probe As New Sockets.TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        Dim port = CType(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()
        BaseUri = New Uri($"http://127.0.0.1:{port}/")
        Listener.Prefixes.Add(BaseUri.ToString)
        ' The listener is started before Serve runs. The task is not awaited, and it runs until
        ' the listener closes.
        Listener.Start()
        Task.Run(AddressOf Serve)
    End Sub

    ''' <summary>/demo.mdf gives 3 bytes; /echo gives the X-Echo header sent; anything else is 404.</summary>
    Private Sub Serve()
        While Listener.IsListening
            Dim context As HttpListenerContext
            Try
                ' GetContext blocks until a request arrives, and it throws once Dispose has closed
                ' the listener.
                context = Listener.GetContext
            Catch ex As Exception
                Return
            End Try
            Dim body As Byte() = Nothing
            Select Case context.Request.Url.AbsolutePath
                Case "/demo.mdf" : body = {1, 2, 3}
                ' A request without the header gets an empty body.
                Case "/echo" : body = Text.Encoding.UTF8.GetBytes(If(context.Request.Headers("X-Echo"), ""))
                Case Else : context.Response.StatusCode = 404
            End Select
            If body IsNot Nothing Then
                context.Response.ContentLength64 = body.Length
                context.Response.OutputStream.Write(body, 0, body.Length)
            End If
            ' The response is closed for every request, including a 404 with no body.
            context.Response.Close()
        End While
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Listener.Close()
    End Sub

    <Fact>
    Public Sub SqlServerFileDatasource_DownloadsItsDatabaseFile()
        Dim dir = Directory.CreateTempSubdirectory("sqlc-mdf")
        Try
            Dim ds As New DatasourceSqlServerFile With {.Download = New Uri(BaseUri, "demo.mdf").ToString, .DownloadDirectory = dir.FullName}
            ' DownloadPending is true before the file exists and false once DownloadData has
            ' written it.
            Assert.True(ds.DownloadPending)
            Assert.Equal(3L, ds.DownloadSize)
            ds.DownloadData()
            Assert.Equal(New Byte() {1, 2, 3}, File.ReadAllBytes(ds.AttachFile.FullName))
            Assert.False(ds.DownloadPending)
        Finally
            dir.Delete(True)
        End Try
    End Sub

    <Fact>
    Public Sub DownloadStringAsync_SendsTheOptionHeadersAndThrowsOnAnErrorStatus()
        Dim options As New HttpClientOptions With {.AdditionHeaders = New Dictionary(Of String, String) From {{"X-Echo", "hola"}}}
        Assert.Equal("hola", New Uri(BaseUri, "echo").DownloadStringAsync(options).SyncResult)
        Dim ex = Assert.Throws(Of SydadexWebException)(Function() New Uri(BaseUri, "missing").DownloadStringAsync().SyncResult)
        ' StatusCode is text holding both the number and the name of the status.
        Assert.Equal("Error 404: NotFound", ex.StatusCode)
    End Sub

End Class
