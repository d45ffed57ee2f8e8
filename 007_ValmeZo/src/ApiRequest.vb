' Represents an incoming API call: path, host, port, method, query values, headers, body and
' authorization token. The Uri constructor fills the path and query values, and sets scheme, host
' and ports only for absolute URIs; everything else is assigned by the caller. RootUrl,
' QueryString, UserId and the cached PayLoad are derived from these when read. ConvertBodyTo turns
' the body into a requested type.
Imports System.Net.Http
Imports System.IO
Imports Sydadex.Sql

Public Class ApiRequest

    Public Sub New(url As Uri)
        Me.New(url.GetAbsolutePath)
        Me.QueryValues = url.QueryValues.ToList
        If url.IsAbsoluteUri Then
            Me.IsHttps = url.IsHttps
            Me.Host = url.HostAndPort
            Me.Port = url.Port
            Me.LocalPort = url.Port
        End If
    End Sub

    Public Sub New(ByVal path As String)
        _Path = path
    End Sub

    Public Property Host As String
    Public Property Port As Integer?

    Public Function MatchesHost(host As String) As Boolean
        ' The port of the argument is the text after its first colon, as an integer. If the
        ' argument and this request both have a port, or both lack one, the full strings are
        ' compared. If only this request has a port, only the parts before the colon are compared:
        ' with Host "api.local:8080" and Port 8080, "api.local" matches. If only the argument has
        ' a port, the result is False.
        Dim port1 = host.Split(":").Skip(1).FirstOrDefault?.ToInt
        If port1.HasValue = Me.Port.HasValue Then
            Return host.EsEquivalente(Me.Host)
        ElseIf port1 Is Nothing Then
            Return host.Split(":").First.EsEquivalente(Me.Host.Split(":").First)
        Else
            Return False
        End If
    End Function

    Public Property LocalPort As Integer?
    Public Property RemoteIpAddress As Net.IPAddress
    Public ReadOnly Property IsLocalConnection As Boolean
        Get
            Dim remoteIp = Me.RemoteIpAddress
            If remoteIp Is Nothing Then Return False

            If remoteIp.IsIPv4MappedToIPv6 Then Return Net.IPAddress.IsLoopback(remoteIp.MapToIPv4)

            Return Net.IPAddress.IsLoopback(remoteIp)
        End Get
    End Property
    ''' <summary>
    ''' Defaults to https; the Uri constructor changes it only for absolute URIs.
    ''' </summary>
    Public Property IsHttps As Boolean = True
    Public ReadOnly Property RootUrl As Uri
        Get
            Dim protocol = If(Me.IsHttps, "https", "http")
            Return $"{protocol}://{Me.Host}".ToUri
        End Get
    End Property
    Public ReadOnly Property Path As String
    Public Property Method As HttpMethod = HttpMethod.Get
    Public Property QueryValues As List(Of KeyValuePair(Of String, String))
    Public ReadOnly Property QueryString As Sydadex.Sql.StringDictionary(Of String)
        Get
            ' A null QueryValues list yields an empty dictionary.
            Dim result As New Sydadex.Sql.StringDictionary(Of String)
            For Each kvp In Me.QueryValues.EmptyIfNull
                result.Add(kvp.Key, kvp.Value)
            Next
            Return result
        End Get
    End Property
    Private _PayLoad As Text.Json.JsonElement
    Public Property PayLoad As Text.Json.JsonElement
        Get
            Try
                ' Parsed from the body text on first read while the stored element counts as null,
                ' then cached; parse failures are rethrown with a localized invalid-JSON message.
                If _PayLoad.IsValueKindNull Then _PayLoad = (Me.Body?.ReadString).ToJsonElement()
            Catch ex As Exception
                Throw New CronoException(Language.Literals.TheContentOfTheRequestBetweenQuotesIsNotAValidJson, ex, False)
            End Try
            Return _PayLoad
        End Get
        Set(value As Text.Json.JsonElement)
            _PayLoad = value
        End Set
    End Property
    Public Property AuthorizationToken As String
    Public Function HasValidToken(issuer As AuthenticationIssuer) As Boolean
        ' A missing issuer gives False instead of an error.
        Return (issuer?.IsValid(Me.AuthorizationToken)).ByDefaultFalse
    End Function
    Private _Username As String
    Public Property Username As String
        Get
            ' A value set explicitly takes priority over the user name read from the token.
            Return If(_Username, Me.AuthorizationToken?.JwtWebTokenUserName)
        End Get
        Set(value As String)
            ' Setting is allowed only under testing; otherwise it throws NotImplementedException.
            If Not CurrentDomain.IsTesting Then
                Throw New NotImplementedException
            End If
            _Username = value
        End Set
    End Property
    Public ReadOnly Property UserId As String
        Get
            Return Me.AuthorizationToken?.JwtWebTokenUserId
        End Get
    End Property
    Public Property Body As Stream
    Public Property Headers As Sydadex.Sql.StringDictionary(Of String)
    ''' <summary>
    ''' Convierte el contenido provisto del stream <see cref="ApiRequest.Body">Body</see> en el objeto provisto, en función del formato de serialización
    ''' de origen.
    ''' </summary>
    ''' <param name="type">Tipo del objeto a convertir</param>
    ''' <returns></returns>
    Public Function ConvertBodyTo(type As Type) As Object
        ' Returns Nothing when either the type or the body is missing. A Stream request returns
        ' the body itself, so no copy is made.
        If type Is Nothing Or Body Is Nothing Then
            Return Nothing
        ElseIf type Is GetType(Stream) Then
            Return Me.Body
        ElseIf type Is GetType(String) Then
            Return Me.Body.ReadString
        ElseIf type Is GetType(Byte()) Then
            ' Copies the rest of the body into memory and returns the bytes.
            Dim bytes As New MemoryStream : Body.CopyTo(bytes) : Return bytes.ToArray()
        Else
            Return Me.Body.ReadString.JsonDeserializeOf(type)
        End If
    End Function

End Class
