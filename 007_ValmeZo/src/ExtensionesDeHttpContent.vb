' Sets and reads the Content-Type of HTTP content and wraps content in a response message. The
' string overload of SetContentType does the actual work, and the other overloads resolve a MIME
' string and pass it on.
Imports System.IO
Imports System.Net.Http.Headers
Imports System.Runtime.CompilerServices
Imports System.Net.Http
Imports Sydadex.Sql

Public Module ExtensionesDeHttpContent

    <Extension>
    Public Sub SetContentType(content As HttpContent, file As FileInfo)
        SetContentTypeFromFileName(content, file.Name)
    End Sub

    <Extension>
    Public Sub SetContentTypeFromFileName(content As HttpContent, fileName As String)
        ' Files with the scss extension get the ScssFragment MIME description. Any other name is
        ' looked up from its path.
        Dim ct = If(fileName.GetFileExtensionFromFileName = FileExtensions.scss,
                    MimeType.ApplicationXScssFragment.DescriptionAttribute(), fileName.ToPathString().MimeType)

        content.SetContentType(ct)
    End Sub

    <Extension>
    Public Sub SetContentType(content As HttpContent, contentType As MimeType)
        content.SetContentType(contentType.DescriptionAttribute())
    End Sub

    <Extension>
    Public Sub SetContentType(content As HttpContent, contentType As String)

        ' A Nothing type leaves the current header untouched.
        If contentType Is Nothing Then Exit Sub

        ' The existing charset is captured first, because assigning a new MediaTypeHeaderValue
        ' would otherwise drop it, for example keeping "utf-8" when switching to "text/css".
        Dim charset As String = content?.Headers?.ContentType?.CharSet

        content.Headers.ContentType = New MediaTypeHeaderValue(contentType)

        If charset IsNot Nothing Then content.Headers.ContentType.CharSet = charset
    End Sub

    <Extension>
    Public Function ReadContent(content As HttpContent) As String
        Return content.ReadAsStringAsync().SyncResult()
    End Function

    <Extension>
    Public Function ContentType(content As HttpContent) As String
        Return content.Headers.ContentType?.ToString()
    End Function

    <Extension>
    Public Function ToHttpResponseMessage(content As HttpContent) As HttpResponseMessage
        Return New HttpResponseMessage() With {.Content = content}
    End Function

End Module
