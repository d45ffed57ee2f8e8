' Turns a failed HttpResponseMessage into an exception. The response body is read synchronously in
' the constructor.
Imports System.Net.Http

Public Class SydadexWebException
    Inherits SydadexException

    Public Property ServerError As IError
    Public Property StatusCode As String
    Public Property Response As HttpResponseMessage
    Private ReadOnly _Message As String

    Public Sub New(response As HttpResponseMessage)
        Me.Response = response
        Me.StatusCode = $"Error {CInt(response.StatusCode)}: { response.StatusCode.ToString}"
        Dim content = response.Content.ReadAsStringAsync.Result
        ' Only a response marked with this header is deserialized as an IError.
        If response.Headers.Contains("X-SydadexWebException") Then
            Me.ServerError = content.TrySydadexDeserialize(Of IError)()
        End If

        ' The message comes from the server error's message, then the response body, then the
        ' status text, for example "Error 404: NotFound".
        Me._Message = (Me.ServerError?.Message).IfIsNull(content.NullIfEmpty) _
            .IfIsNull(StatusCode)
    End Sub

    Public Overrides ReadOnly Property Message As String
        Get
            Return _Message
        End Get
    End Property
End Class
