' Helpers for byte arrays: one wraps content in an HTTP response that is downloaded as a named
' attachment, and the others compute the Git blob object ID of bytes or of a file.
Imports System.IO
Imports System.Net.Http
Imports System.Security.Cryptography
Imports System.Text
Imports Sydadex.Sql

Public Module ExtensionesDeBytes

    Public Function ToHttpResponse(content As Byte(),
                                   filename As String,
                                   Optional mimeType As MimeType = MimeType.pdf) As HttpResponseMessage
        Dim response = New HttpResponseMessage() With {
            .Content = New StreamContent(New MemoryStream(content))
        }
        response.Content.SetContentType(mimeType)
        response.Content.Headers.ContentDisposition = (New Headers.ContentDispositionHeaderValue("attachment") With {.FileName = filename})
        Return response
    End Function

    <Runtime.CompilerServices.Extension>
    Public Function GetGitBlobSha1(bytes As Byte()) As String
        ' Git hashes the header "blob <length>" and a NUL, followed by the content; for 5 bytes
        ' the header is "blob 5\0".
        Dim header = $"blob {bytes.Length}".NoTranslate & vbNullChar
        Dim res = Encoding.UTF8.GetBytes(header).Concat(bytes).ToArray

        Using hasher As SHA1 = SHA1.Create()
            ' BitConverter gives "AB-CD-…", so dropping the dashes and lowercasing yields the
            ' 40-character hex ID that Git shows.
            Return BitConverter.ToString(hasher.ComputeHash(res)).Replace("-", "").ToLower()
        End Using
    End Function

    <Runtime.CompilerServices.Extension>
    Public Function GetGitBlobSha1(file As IO.FileInfo) As String
        Return GetGitBlobSha1(file.ReadAllBytes)
    End Function

End Module
