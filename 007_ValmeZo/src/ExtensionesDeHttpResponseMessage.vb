' Reads HTTP responses as a string, JSON, XML or a typed object, and reads or adds headers.
' StringContent blocks on the async read, and JsonObject, GetContent, XmlContent and To all build
' on it. The header helpers look only in the response headers, except ContentType and
' ContentLengthHeader, which read the content headers.
Imports System.Net.Http.Headers
Imports System.Runtime.CompilerServices
Imports System.Text.Json.Nodes
Imports System.Net.Http
Imports System.Xml.Linq
Imports Sydadex.Sql

Public Module ExtensionesDeHttpResponseMessage

    Public Const XCacheHeader = "X-Cache"
    Public Const XContentTypeHeader = "Content-Type"

    <Extension>
    Public Function StringContent(response As HttpResponseMessage) As String
        ' A Nothing response gives Nothing, but a response whose Content is Nothing still throws.
        If response Is Nothing Then Return Nothing
        Return response.Content.ReadAsStringAsync.SyncResult
    End Function

    <Extension>
    Public Function JsonObject(response As HttpResponseMessage) As JsonObject
        Return response.StringContent.ToJsonObject()
    End Function

    <Extension>
    Public Function GetContent(Of T)(response As HttpResponseMessage) As T
        Return response.StringContent.JsonDeserialize(Of T)()
    End Function

    <Extension>
    Public Function XmlContent(response As HttpResponseMessage) As XDocument
        Return response.StringContent.ToXDocument()
    End Function

    <Extension>
    Public Function ContentType(response As HttpResponseMessage) As String
        Return response.Content?.ContentType
    End Function

    <Extension>
    Public Function IsJson(response As HttpResponseMessage) As Boolean
        ' This is an exact string comparison, so "application/json" without the utf-8 charset
        ' suffix returns False.
        Return response.ContentType = "application/json; charset=utf-8"
    End Function

    <Extension>
    Public Function ContentMimeType(msg As HttpResponseMessage) As MimeType
        Return New ContentTypeString(msg.ContentType).ContentMimeType
    End Function


    <Extension>
    Public Function RedirectLocation(response As HttpResponseMessage) As Uri
        Return response?.Headers?.Location
    End Function

    <Extension>
    Public Function DictionaryHeader(message As HttpResponseMessage) As Dictionary(Of String, String)
        Dim headers As New Dictionary(Of String, String)
        For Each item In message.Headers
            ' A header with several values is stored as one comma-joined string.
            headers.Add(item.Key, item.Value.JoinComma())
        Next
        Return headers
    End Function


    <Extension>
    Public Function [To](Of T)(response As HttpResponseMessage) As T
        ' When T is a type the response itself satisfies, the response is returned as it is and
        ' its body is not read.
        If TypeOf response Is T Then Return response.Cast(Of T)()

        Return response.StringContent().JsonDeserialize(Of T)()
    End Function

    <Extension>
    Public Function AddCacheHeader(message As HttpResponseMessage) As HttpResponseMessage
        ' Headers.Add appends, so calling this twice stores two "HIT" values, and CacheHeader
        ' returns only the first.
        message.Headers.Add(XCacheHeader, "HIT")
        Return message
    End Function

    <Extension>
    Public Function CacheHeader(message As HttpResponseMessage) As String
        If message.Headers.Contains(XCacheHeader) Then
            Return message.Headers.GetValues(XCacheHeader).FirstOrDefault()
        End If

        Return Nothing
    End Function

    <Extension>
    Public Function ContentTypeHeader(message As HttpResponseMessage) As String
        If Not message.Headers.IsEmpty AndAlso message.Headers.Contains(XContentTypeHeader) Then
            Return message.Headers.GetValues(XContentTypeHeader).FirstOrDefault()
        End If

        Return Nothing
    End Function

    <Extension>
    Public Function ContentLengthHeader(message As HttpResponseMessage) As Long
        ' When the content length is unknown, the result is 0.
        Return message.Content.Headers.ContentLength.GetValueOrDefault(0)
    End Function

End Module
