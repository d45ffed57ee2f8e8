' Stand-in (stubs/AwsServices): not the AWS SDK. Small clients for the AWS services whose SDK
' packages are not served; they speak each service's own wire protocol (query, JSON, REST-XML,
' REST-JSON), signed with AWSSDK.Core's SigV4 signer, to the endpoint that ServiceURL (or the
' AWS_ENDPOINT_URL setting) names, such as a local moto server. Only the members the program calls.
Imports System.Globalization
Imports System.Net.Http
Imports System.Text
Imports System.Text.Json
Imports Amazon.Runtime
Imports Amazon.Runtime.Internal.Auth
Imports Amazon.Runtime.Credentials
Imports Amazon.Util

Namespace Amazon.StandIn

    ''' <summary>Settings shared by the stand-in clients, as in the SDK's ClientConfig.</summary>
    Public MustInherit Class StandInClientConfig
        Public Property ServiceURL As String
        Public Property RegionEndpoint As RegionEndpoint
    End Class

    ''' <summary>Error answered by the service.</summary>
    Public Class StandInServiceException
        Inherits AmazonServiceException
        Public Sub New(message As String, status As Net.HttpStatusCode, code As String)
            MyBase.New(message)
            Me.StatusCode = status
            Me.ErrorCode = code
        End Sub
    End Class

    ''' <summary>
    ''' Endpoint, signing and the four wire protocols the stand-in clients use.
    ''' </summary>
    Public MustInherit Class StandInServiceClient
        Implements IDisposable

        Private Shared ReadOnly Http As New HttpClient()
        Private ReadOnly Credentials As AWSCredentials
        Protected ReadOnly Region As RegionEndpoint
        Protected ReadOnly Endpoint As Uri
        Private ReadOnly SigningName As String

        ''' <param name="signingName">service name of the signature scope (iam, route53...)</param>
        ''' <param name="hostPrefix">host of the public endpoint before the region (or the whole host when global)</param>
        ''' <param name="globalRegion">region the service signs with when it is global (Nothing when regional)</param>
        Protected Sub New(credentials As AWSCredentials, config As StandInClientConfig, signingName As String, hostPrefix As String, Optional globalRegion As String = Nothing)
            Me.Credentials = If(credentials, DefaultAWSCredentialsIdentityResolver.GetCredentials())
            Dim reg = If(config?.RegionEndpoint, If(FallbackRegionFactory.GetRegionEndpoint(), RegionEndpoint.USEast1))
            Me.Region = If(globalRegion Is Nothing, reg, RegionEndpoint.GetBySystemName(globalRegion))
            Me.SigningName = signingName
            Dim url = config?.ServiceURL
            ' Only ServiceURL and the global AWS_ENDPOINT_URL variable are read. The SDK also
            ' honours service-specific variables such as AWS_ENDPOINT_URL_IAM and endpoint
            ' settings in the shared config file.
            If String.IsNullOrEmpty(url) Then url = Environment.GetEnvironmentVariable("AWS_ENDPOINT_URL")
            If String.IsNullOrEmpty(url) Then
                url = If(globalRegion Is Nothing, $"https://{hostPrefix}.{Region.SystemName}.amazonaws.com", $"https://{hostPrefix}")
            End If
            Me.Endpoint = New Uri(url.TrimEnd("/"c) & "/")
        End Sub

        ''' <summary>
        ''' Dispose does nothing here. An SDK client's Dispose releases its runtime pipeline and
        ''' HTTP resources.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub

#Region "Wire protocols"

        ''' <summary>AWS query protocol: form POST of Action, Version and the parameters; XML answer (the ...Result element).</summary>
        Protected Async Function QueryAsync(action As String, version As String, parameters As IEnumerable(Of KeyValuePair(Of String, String)), ct As Threading.CancellationToken) As Task(Of XElement)
            Dim form = {New KeyValuePair(Of String, String)("Action", action), New KeyValuePair(Of String, String)("Version", version)}.
                Concat(parameters.Where(Function(p) p.Value IsNot Nothing)).
                Select(Function(p) Uri.EscapeDataString(p.Key) & "=" & Uri.EscapeDataString(p.Value))
            Dim body = String.Join("&", form)
            Dim text = Await SendAsync(HttpMethod.Post, "", "", body, "application/x-www-form-urlencoded; charset=utf-8", Nothing, ct)
            Dim root = XElement.Parse(text)
            Return If(root.Elements.FirstOrDefault(Function(e) e.Name.LocalName = action & "Result"), root)
        End Function

        ''' <summary>AWS JSON 1.1 protocol: POST with X-Amz-Target.</summary>
        Protected Async Function JsonAsync(target As String, request As Object, ct As Threading.CancellationToken) As Task(Of JsonElement)
            Dim body = JsonSerializer.Serialize(request)
            Dim text = Await SendAsync(HttpMethod.Post, "", "", body, "application/x-amz-json-1.1", {New KeyValuePair(Of String, String)("X-Amz-Target", target)}, ct)
            Return JsonDocument.Parse(If(String.IsNullOrEmpty(text), "{}", text)).RootElement
        End Function

        ''' <summary>REST protocols: GET of a resource path; XML answer.</summary>
        Protected Async Function RestXmlAsync(path As String, query As IEnumerable(Of KeyValuePair(Of String, String)), ct As Threading.CancellationToken) As Task(Of XElement)
            Dim text = Await SendAsync(HttpMethod.Get, path, CanonicalQuery(query), Nothing, Nothing, Nothing, ct)
            Return XElement.Parse(text)
        End Function

        ''' <summary>REST protocols: GET of a resource path; JSON answer.</summary>
        Protected Async Function RestJsonAsync(path As String, query As IEnumerable(Of KeyValuePair(Of String, String)), ct As Threading.CancellationToken) As Task(Of JsonElement)
            Dim text = Await SendAsync(HttpMethod.Get, path, CanonicalQuery(query), Nothing, Nothing, Nothing, ct)
            Return JsonDocument.Parse(If(String.IsNullOrEmpty(text), "{}", text)).RootElement
        End Function

        Private Shared Function CanonicalQuery(query As IEnumerable(Of KeyValuePair(Of String, String))) As String
            If query Is Nothing Then Return ""
            Return String.Join("&", query.Where(Function(p) p.Value IsNot Nothing).
                                     OrderBy(Function(p) p.Key, StringComparer.Ordinal).
                                     Select(Function(p) Uri.EscapeDataString(p.Key) & "=" & Uri.EscapeDataString(p.Value)))
        End Function

        ''' <summary>Signs (SigV4) and sends one request; throws the service's error.</summary>
        Private Async Function SendAsync(method As HttpMethod, path As String, query As String, body As String, contentType As String, extraHeaders As IEnumerable(Of KeyValuePair(Of String, String)), ct As Threading.CancellationToken) As Task(Of String)
            Dim resourcePath = "/" & path.TrimStart("/"c)
            Dim basePath = Endpoint.AbsolutePath.TrimEnd("/"c)
            Dim uri As New Uri($"{Endpoint.Scheme}://{Endpoint.Authority}{basePath}{resourcePath}{If(query = "", "", "?" & query)}")
            Dim now = Date.UtcNow
            Dim bodyBytes = If(body Is Nothing, Array.Empty(Of Byte), Encoding.UTF8.GetBytes(body))
            Dim bodyHash = AWSSDKUtils.ToHex(AWS4Signer.ComputeHash(bodyBytes), True)
            Dim creds = Credentials.GetCredentials()
            Dim headers As New SortedDictionary(Of String, String)(StringComparer.Ordinal) From {
                {"host", uri.Authority},
                {"x-amz-date", now.ToString("yyyyMMdd'T'HHmmss'Z'", CultureInfo.InvariantCulture)},
                {"x-amz-content-sha256", bodyHash}
            }
            If contentType IsNot Nothing Then headers("content-type") = contentType
            If creds.UseToken Then headers("x-amz-security-token") = creds.Token
            For Each h In If(extraHeaders, {})
                headers(h.Key.ToLowerInvariant) = h.Value
            Next
            Dim signedHeaders = String.Join(";", headers.Keys)
            Dim canonical = String.Join(vbLf, method.Method, basePath & resourcePath, query,
                                        String.Concat(headers.Select(Function(h) h.Key & ":" & h.Value.Trim & vbLf)),
                                        signedHeaders, bodyHash)
            Dim signature = AWS4Signer.ComputeSignature(creds, Region.SystemName, now, SigningName, signedHeaders, canonical)
            Using msg As New HttpRequestMessage(method, uri)
                For Each h In headers
                    If h.Key = "host" OrElse h.Key = "content-type" Then Continue For
                    msg.Headers.TryAddWithoutValidation(h.Key, h.Value)
                Next
                msg.Headers.TryAddWithoutValidation("Authorization", signature.ForAuthorizationHeader)
                If body IsNot Nothing Then
                    msg.Content = New ByteArrayContent(bodyBytes)
                    msg.Content.Headers.TryAddWithoutValidation("Content-Type", contentType)
                End If
                ' The request is sent only once, with no retry or backoff on throttling or server
                ' errors, unlike the SDK's default retry policy.
                Using resp = Await Http.SendAsync(msg, ct)
                    Dim text = Await resp.Content.ReadAsStringAsync(ct)
                    If Not resp.IsSuccessStatusCode Then Throw ServiceError(resp.StatusCode, text)
                    Return text
                End Using
            End Using
        End Function

        Private Shared Function ServiceError(status As Net.HttpStatusCode, text As String) As Exception
            Dim code As String = Nothing, message As String = text
            Try
                If text.TrimStart.StartsWith("<") Then
                    Dim x = XElement.Parse(text)
                    code = x.Descendants.FirstOrDefault(Function(e) e.Name.LocalName = "Code")?.Value
                    message = If(x.Descendants.FirstOrDefault(Function(e) e.Name.LocalName = "Message")?.Value, text)
                ElseIf text.TrimStart.StartsWith("{") Then
                    Dim j = JsonDocument.Parse(text).RootElement
                    ' __type is kept whole here. The SDK takes only the part after a '#' namespace
                    ' prefix as the error code, so codes from this path may still carry that
                    ' prefix.
                    code = Str(j, "__type")
                    message = If(Str(j, "message"), If(Str(j, "Message"), text))
                End If
            Catch ex As Exception
            End Try
            ' Every failure becomes this one exception type, with the code in ErrorCode and in the
            ' message. The SDK maps known codes to service-specific exceptions such as IAM's
            ' NoSuchEntityException, so catch blocks for those types never run against this class.
            Return New StandInServiceException($"{code}: {message}", status, code)
        End Function

#End Region

#Region "Reading answers"

        ''' <summary>Value of the child element (by local name) or Nothing.</summary>
        Protected Shared Function Val(x As XElement, name As String) As String
            Return x?.Elements.FirstOrDefault(Function(e) e.Name.LocalName = name)?.Value
        End Function

        Protected Shared Function Child(x As XElement, name As String) As XElement
            Return x?.Elements.FirstOrDefault(Function(e) e.Name.LocalName = name)
        End Function

        ''' <summary>The items of a list element: &lt;name&gt;&lt;member/&gt;...&lt;/name&gt;.</summary>
        Protected Shared Function Items(x As XElement, name As String) As IEnumerable(Of XElement)
            Dim list = Child(x, name)
            If list Is Nothing Then Return Enumerable.Empty(Of XElement)
            Return list.Elements.ToList
        End Function

        Protected Shared Function ValDate(x As XElement, name As String) As Date?
            Dim s = Val(x, name)
            If String.IsNullOrEmpty(s) Then Return Nothing
            Return Date.Parse(s, CultureInfo.InvariantCulture, DateTimeStyles.AdjustToUniversal Or DateTimeStyles.AssumeUniversal)
        End Function

        Protected Shared Function ValLong(x As XElement, name As String) As Long?
            Dim s = Val(x, name)
            If String.IsNullOrEmpty(s) Then Return Nothing
            Return Long.Parse(s, CultureInfo.InvariantCulture)
        End Function

        Protected Shared Function ValBool(x As XElement, name As String) As Boolean?
            Dim s = Val(x, name)
            If String.IsNullOrEmpty(s) Then Return Nothing
            Return Boolean.Parse(s)
        End Function

        Protected Shared Function Str(j As JsonElement, name As String) As String
            Dim p As JsonElement
            If j.ValueKind = JsonValueKind.Object AndAlso j.TryGetProperty(name, p) AndAlso p.ValueKind <> JsonValueKind.Null Then
                Return If(p.ValueKind = JsonValueKind.String, p.GetString, p.GetRawText)
            End If
            Return Nothing
        End Function

        Protected Shared Function Bool(j As JsonElement, name As String) As Boolean?
            Dim s = Str(j, name)
            If s Is Nothing Then Return Nothing
            Return Boolean.Parse(s)
        End Function

        ''' <summary>JSON protocols send dates as epoch seconds (or as ISO text in REST-JSON).</summary>
        Protected Shared Function JDate(j As JsonElement, name As String) As Date?
            Dim p As JsonElement
            If Not (j.ValueKind = JsonValueKind.Object AndAlso j.TryGetProperty(name, p)) Then Return Nothing
            Select Case p.ValueKind
                Case JsonValueKind.Number : Return DateTimeOffset.FromUnixTimeMilliseconds(CLng(p.GetDouble * 1000)).UtcDateTime
                Case JsonValueKind.String : Return Date.Parse(p.GetString, CultureInfo.InvariantCulture, DateTimeStyles.AdjustToUniversal Or DateTimeStyles.AssumeUniversal)
                Case Else : Return Nothing
            End Select
        End Function

        Protected Shared Function Arr(j As JsonElement, name As String) As IEnumerable(Of JsonElement)
            Dim p As JsonElement
            If j.ValueKind = JsonValueKind.Object AndAlso j.TryGetProperty(name, p) AndAlso p.ValueKind = JsonValueKind.Array Then Return p.EnumerateArray.ToList
            Return Enumerable.Empty(Of JsonElement)
        End Function

        Protected Shared Function KV(key As String, value As String) As KeyValuePair(Of String, String)
            Return New KeyValuePair(Of String, String)(key, value)
        End Function

#End Region

    End Class

End Namespace
