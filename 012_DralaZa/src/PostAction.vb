' Sends Data to Address through WebClient.Upload and stores the response text in Result. What is
' sent depends on ContentType: a JSON string when it is "application/json", otherwise form fields.
' The reply may then be turned from JSON into XML or dataset XML, is logged, and finally
' ExecuteSqlCodeAction runs.
Imports System.Net
Imports System.Runtime.CompilerServices
Imports ValmeZo
Imports System.Collections.Specialized
Imports Sydadex.Sql

<SDL("POST")>
<Category("Web services")>
Public Class PostAction
    Inherits EngineAction(Of String)

    Public Property Address As Uri
    Public Property Data As ExpressionDictionary
    Public Property Authorization As String
    Public Property UserAgent As String = "Sydadex"
    Public Property ContentType As String = "application/x-www-form-urlencoded"
    Public Property TransformJsonTo As OutputFormats = OutputFormats.Bytes

    <[Content](GetType(BulkDatasetAction))>
    Public Property BulkDataset As BulkDatasetAction

    <[Content](GetType(ExecuteSqlCodeAction))>
    Public Property ExecuteSqlCodeAction As ExecuteSqlCodeAction

    Protected Overrides Sub Invoke(engine As EngineContext, logger As CronoLogger)

        ' Sets TLS 1.2 process-wide through the shared GetAction helper before each request.
        GetAction.SetDefaultSecurityProtocol()

        Dim _WebClient As WebClient = WebClient()
        Me.Result = _WebClient.Upload(Address, Content(engine))

        ' Conversion happens only for formats other than Bytes and BytesOptimized. Xml keeps the
        ' XDocument text, and any other format returns the XML of a DataSet inferred from it.
        If TransformJsonTo.NotIn({OutputFormats.Bytes, OutputFormats.BytesOptimized}) Then

            logger.WriteLine(Me.Result)
            Dim _Xml As XDocument = Result.JsonToXml
            If TransformJsonTo = OutputFormats.Xml Then
                Me.Result = _Xml.ToString()
            Else
                Dim _Dataset As DataSet = _Xml.InferDataset
                Me.Result = _Dataset.GetXml()
            End If

        End If

        logger.WriteLine(Me.Result)

        ' This throws after the request has already been sent, and the ExecuteSqlCodeAction below
        ' is then skipped.
        If Me.BulkDataset IsNot Nothing Then
            Throw New NotImplementedException(Language.Literals.MissingMemoryLocationQuestion)
        End If

        If Me.ExecuteSqlCodeAction IsNot Nothing Then Me.ExecuteSqlCodeAction.Execute(engine)

    End Sub

    Public Function WebClient() As WebClient
        WebClient = New WebClient()
        WebClient.Encoding = System.Text.Encoding.UTF8
        If Me.UserAgent IsNot Nothing Then WebClient.Headers.Add(HttpRequestHeader.UserAgent, Me.UserAgent)
        If Me.Authorization IsNot Nothing Then WebClient.Headers.Add(HttpRequestHeader.Authorization, Me.Authorization)
        ' A Nothing ContentType omits the header; Content then takes its form branch.
        If Me.ContentType IsNot Nothing Then WebClient.Headers.Add(HttpRequestHeader.ContentType, Me.ContentType)
    End Function

    Public Function Content(engine As EngineContext) As Object
        ' This is a whole-string match, so a value like "application/json; charset=utf-8" is sent
        ' as form fields.
        Select Case ContentType
            Case "application/json"
                Return JsonConverter.JsonSerialize(CType(Data.Evaluate(engine), Object))
            Case Else
                Dim _Data As New Specialized.NameValueCollection
                For Each item In Me.Data.Keys
                    Dim value = Me.Data(item).Evaluate(engine)
                    ' Each key is evaluated against the engine separately and its value converted
                    ' with CStr.
                    _Data.Add(item, CStr(value))
                Next
                Return _Data
        End Select
    End Function

End Class
