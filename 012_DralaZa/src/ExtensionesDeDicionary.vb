' Turns a string-keyed dictionary into an HTTP response by serializing it to JSON and sending it
' with the JSON MIME type and a status code, which defaults to OK.
Imports ValmeZo
Imports Sydadex.Sql
Imports ValmeZo.ExtensionesDeString
Imports System.Net
Imports System.Net.Http

Public Module ExtensionesDeDicionary

    <Runtime.CompilerServices.Extension()> Public Function ToJsonResponseMessage(dic As StringDictionary(Of Object),
                                                                                   Optional statusCode As HttpStatusCode = HttpStatusCode.OK) As HttpResponseMessage
        Return ToHttpResponseMessage(JsonConverter.JsonSerialize(dic), MimeType.Json, statusCode)
    End Function


End Module
