Imports System.IO
Imports System.Net
Imports System.Net.Http
Imports System.Runtime.CompilerServices

''' <summary>
''' The HTTP pieces ExtensionesDeUri and HttpClientOptions build on.
''' </summary>
Public Module ExtensionesDeHttp

    ''' <summary>
    ''' A client that sends the credentials, or the process's default credentials when there are none.
    ''' </summary>
    <Extension>
    Public Function HttpClient(credentials As ICredentials) As HttpClient
        Dim handler As New HttpClientHandler With {.Credentials = credentials, .UseDefaultCredentials = credentials Is Nothing}
        Dim client As New HttpClient(handler, disposeHandler:=True)
        ' Timeouts are given per request by the cancellation token of HttpClientOptions.
        client.Timeout = Threading.Timeout.InfiniteTimeSpan
        Return client
    End Function

    ''' <summary>
    ''' The exception that tells why the response failed.
    ''' </summary>
    <Extension>
    Public Function Exception(response As HttpResponseMessage) As SydadexWebException
        Return New SydadexWebException(response)
    End Function

    <Extension>
    Public Sub AssertSuccessStatusCode(response As HttpResponseMessage)
        If Not response.IsSuccessStatusCode Then Throw response.Exception
    End Sub

    ''' <summary>
    ''' Awaits without coming back to the caller's context, so that waiting on the result from that
    ''' context does not block it.
    ''' </summary>
    <Extension>
    Public Function PreventDeadlocks(Of T)(task As Task(Of T)) As ConfiguredTaskAwaitable(Of T)
        Return task.ConfigureAwait(False)
    End Function

    ''' <summary>
    ''' Waits for the task and gives its result; a failure is thrown as the task's own exception.
    ''' </summary>
    <Extension>
    Public Function SyncResult(Of T)(task As Task(Of T)) As T
        Return task.ConfigureAwait(False).GetAwaiter.GetResult
    End Function

    <Extension>
    Public Sub SyncResult(task As Task)
        task.ConfigureAwait(False).GetAwaiter.GetResult()
    End Sub

End Module

''' <summary>
''' The body of a response, read as it arrives; closing it releases the response.
''' </summary>
Public Class HttpStream
    Inherits Stream

    Private ReadOnly Response As HttpResponseMessage
    Private ReadOnly Body As Stream

    Public Sub New(response As HttpResponseMessage)
        Me.Response = response
        Body = response.Content.ReadAsStream
    End Sub

    Public Overrides ReadOnly Property CanRead As Boolean = True
    Public Overrides ReadOnly Property CanSeek As Boolean = False
    Public Overrides ReadOnly Property CanWrite As Boolean = False

    ''' <summary>The Content-Length the server sent.</summary>
    Public Overrides ReadOnly Property Length As Long
        Get
            Return If(Response.Content.Headers.ContentLength, 0)
        End Get
    End Property

    Public Overrides Property Position As Long
        Get
            Return Body.Position
        End Get
        Set(value As Long)
            Throw New NotSupportedException
        End Set
    End Property

    Public Overrides Function Read(buffer() As Byte, offset As Integer, count As Integer) As Integer
        Return Body.Read(buffer, offset, count)
    End Function

    Public Overrides Sub Flush()
    End Sub

    Public Overrides Function Seek(offset As Long, origin As SeekOrigin) As Long
        Throw New NotSupportedException
    End Function

    Public Overrides Sub SetLength(value As Long)
        Throw New NotSupportedException
    End Sub

    Public Overrides Sub Write(buffer() As Byte, offset As Integer, count As Integer)
        Throw New NotSupportedException
    End Sub

    Protected Overrides Sub Dispose(disposing As Boolean)
        If disposing Then
            Body.Dispose()
            Response.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

End Class
