Imports System.Net
Imports System.Text
Imports System.Runtime.CompilerServices
Imports ValmeZo
Imports Sydadex.Sql
Imports System.Xml.Linq

<SDL("GET")>
<Category("Web services")>
Public Class GetAction
    Inherits EngineAction(Of String)

    Public Property RequestUri As IExpression(Of String)

    Public Property Parameters As List(Of ISqlVariable)

    Public Property ServiceParameters As List(Of ISqlVariable)

    ''' <summary>
    ''' Gets or sets an HTTP request authorization code.
    ''' </summary>
    Public Property Authorization As String

    ''' <summary>
    ''' Instruct to perform the automatic json parsing and convert it to the defined dataset structure
    ''' </summary>
    ''' <returns></returns>
    Public Property TransformJsonTo As OutputFormats = OutputFormats.Bytes

    ''' <summary>
    ''' Represents the user agent header used in the http request
    ''' </summary>
    ''' <returns></returns>
    Public Property UserAgent As String = "Sydadex"

    ''' <summary>
    ''' When specified, the response will be injected into this action
    ''' </summary>
    ''' <returns></returns>
    <[Content](GetType(BulkDatasetAction))>
    Public Property BulkDataset As BulkDatasetAction

    <[Content](GetType(ExecuteSqlCodeAction))>
    Public Property ExecuteSqlCodeAction As ExecuteSqlCodeAction

    ''' <summary>
    ''' If ServiceParameters is set, Parameters is ignored. Otherwise Parameters is appended after
    ''' "?" as a URL-encoded query string.
    ''' </summary>
    Public Function Uri(engine As EngineContext) As Uri
        If Me.RequestUri Is Nothing Then Throw New SydadexException(Language.Literals.ItIsNeededRequestUri)
        Dim _RequestUri = Me.RequestUri.Evaluate(engine).ToUri
        If ServiceParameters IsNot Nothing Then Return _RequestUri.AddServiceParameters(ServiceParameters, engine)
        If Parameters IsNot Nothing Then Return $"{_RequestUri}?{Parameters.UrlEncoded}".ToUri
        Return _RequestUri
    End Function

    ''' <summary>
    ''' This sets a process-wide setting. It replaces every other enabled protocol with TLS 1.2 for
    ''' all later connections in the process.
    ''' </summary>
    Public Shared Sub SetDefaultSecurityProtocol()
        System.Net.ServicePointManager.SecurityProtocol = System.Net.SecurityProtocolType.Tls12
    End Sub

    Protected Overrides Sub Invoke(engine As EngineContext, logger As CronoLogger)

        SetDefaultSecurityProtocol()

        ' The logged time includes evaluating the URI as well as the download.
        Dim t0 = Date.Now
        Dim _Uri = Uri(engine)
        Dim _bytes As Byte()
        Using _WebClient = WebClient()
            _bytes = _WebClient.DownloadData(_Uri)
            Me.Result = _bytes.GetString
        End Using

        ' The byte count is for the raw reply, before any JSON conversion.
        logger.WriteLine(String.Format(Language.Literals.DownloadedParameterBytesParenthesesParameterMilliseconds, _bytes.Count, CLng(Date.Now.Subtract(t0).TotalMilliseconds)))

        ' Any format other than Bytes or BytesOptimized assumes the reply is JSON. Formats other
        ' than Xml go through an inferred DataSet, and Result becomes that DataSet's XML.
        If TransformJsonTo.NotIn({OutputFormats.Bytes, OutputFormats.BytesOptimized}) Then

            Dim _Xml As XDocument = Result.JsonToXml
            If TransformJsonTo = OutputFormats.Xml Then
                Me.Result = _Xml.ToString()
            Else
                Dim _Dataset As DataSet = _Xml.InferDataset
                Me.Result = _Dataset.GetXml()
            End If

        End If


        ' The bulk load reads the final Result, so it must run after the conversion above.
        If Me.BulkDataset IsNot Nothing Then
            Me.BulkDataset.Dataset = New MemoryLocation(Me.Result)
            BulkDataset.Execute(engine)
        End If

        ' This runs after the bulk load.
        If Me.ExecuteSqlCodeAction IsNot Nothing Then Me.ExecuteSqlCodeAction.Execute(engine)

    End Sub

    ''' <summary>
    ''' A new client is created on each call, and the caller must dispose it. Headers are added only
    ''' when not Nothing. UserAgent defaults to "Sydadex".
    ''' </summary>
    Public Function WebClient() As WebClient
        WebClient = New WebClient()
        WebClient.Encoding = Encoding.UTF8
        If Me.UserAgent IsNot Nothing Then WebClient.Headers.Add(HttpRequestHeader.UserAgent, Me.UserAgent)
        If Me.Authorization IsNot Nothing Then WebClient.Headers.Add(HttpRequestHeader.Authorization, Me.Authorization)
    End Function

    Public Function DownloadString(engine As EngineContext) As String
        engine.Execute(Me)
        Return Me.Result
    End Function

End Class
