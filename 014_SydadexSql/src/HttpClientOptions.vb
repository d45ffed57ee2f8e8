' Holds per-request HTTP settings and applies them: AddHeaders copies the user agent,
' authorization and extra headers onto a request, CancellationToken turns Timeout into a token,
' and HttpClient builds a client from Credentials. SetCutomUriOptions fills in credentials from
' the URI, so it must run before HttpClient for those credentials to be used.
Imports System.Net
Imports System.Net.Http

Public Class HttpClientOptions

    Property Method As HttpMethod = HttpMethod.Get
    Property PostContent As HttpContent = Nothing
    Property Timeout As TimeSpan = New TimeSpan()

    Property Credentials As ICredentials = Nothing
    Property AuthorizationHeader As String

    Property AdditionHeaders As Dictionary(Of String, String)

    ''' <summary>
    ''' The same headers under the name most callers give them.
    ''' </summary>
    Property AdditionalHeaders As Dictionary(Of String, String)
        Get
            Return AdditionHeaders
        End Get
        Set(value As Dictionary(Of String, String))
            AdditionHeaders = value
        End Set
    End Property

    Property DownloadProgress As DownloadProgress

    Property UserAgent As String = "Crono"

    Sub New()
        ' Nothing for the TimeSpan means zero, so a default instance has no timeout and no
        ' credentials.
        Me.New(Nothing, Nothing)
    End Sub

    Friend Sub New(ts As TimeSpan, Optional credentials As ICredentials = Nothing)
        Timeout = ts
        Me.Credentials = credentials
    End Sub

    ReadOnly Property IsGet As Boolean
        Get
            Return Method = HttpMethod.Get
        End Get
    End Property

    ReadOnly Property IsPost As Boolean
        Get
            Return Method = HttpMethod.Post
        End Get
    End Property


    ReadOnly Property CancellationToken As Threading.CancellationToken
        Get
            ' A zero timeout gives the default token, which never cancels; otherwise each read
            ' makes a new source whose countdown starts then, e.g. a 30-second Timeout cancels 30
            ' seconds after this read.
            If Me.Timeout.TotalMilliseconds = 0 Then
                Return Nothing
            End If

            Dim cts As New Threading.CancellationTokenSource(Me.Timeout)

            Return cts.Token

        End Get
    End Property

    Public Sub AddHeaders(msg As HttpRequestMessage)
        If Me.UserAgent IsNot Nothing Then
            msg.Headers.Add("User-Agent", Me.UserAgent)
        End If
        If Me.AuthorizationHeader IsNot Nothing Then
            msg.Headers.Add("Authorization", Me.AuthorizationHeader)
        End If


        For Each kvp In Me.AdditionHeaders.EmptyIfNull
            msg.Headers.Add(kvp.Key, kvp.Value)
        Next

    End Sub

    Public Sub SetCutomUriOptions(uri As Uri)
        If Me.Credentials Is Nothing Then
            Me.Credentials = uri.ActualCredentials()
        End If

        ' Only while the user agent is still the default and the host matches does it become
        ' Nothing, which makes AddHeaders leave out the header.
        If Me.UserAgent = "Crono" AndAlso uri.Host = "app.echr.coe.int" Then
            Me.UserAgent = Nothing
        End If
    End Sub

    Public Function HttpClient() As System.Net.Http.HttpClient
        Return Me.Credentials.HttpClient()
    End Function
End Class
