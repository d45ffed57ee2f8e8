' Splits a Content-Type header value into its main type and charset. From these it builds a
' matching MimeType value and a MediaTypeHeaderValue.
Imports System.Net.Http.Headers
Imports Sydadex.Sql

Public Class ContentTypeString
    Private ContentType As String
    Sub New(contentType As String)
        Me.ContentType = contentType
    End Sub

    Public ReadOnly Property ContentMimeType As MimeType
        Get
            Dim mainTypeText = MainType()
            ' Compares the untrimmed main type exactly with each MimeType description. No match
            ' yields the enum's default value.
            Return GetType(MimeType).GetEnumerationValues.Select(Function(mime) CType(mime, MimeType)).Where(Function(mime) mime.DescriptionAttribute = mainTypeText).FirstOrDefault.IfIsNull(CType(Nothing, MimeType))
        End Get
    End Property

    Public ReadOnly Property MainType() As String
        Get
            ' "text/html; charset=utf-8" gives "text/html". A Nothing content type gives Nothing.
            Return ContentType?.Split(";").First()
        End Get
    End Property

    Public ReadOnly Property CharSet() As String
        Get
            ' Only the last segment after ";" is checked. The example above yields "utf-8".
            If ContentType?.Contains(";") Then
                Dim second = ContentType.Split(";").Last.Trim()
                If second.StartsWith("charset=") Then Return second.Split("=").Last
            End If
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property MediaType() As MediaTypeHeaderValue
        Get
            ' With no content type the result is Nothing instead of a header value.
            If MainType() Is Nothing Then Return Nothing

            Return New MediaTypeHeaderValue(MainType()) With {
                .CharSet = CharSet
            }
        End Get
    End Property

    Public Shared Function GetMediaType(contentType As String) As MediaTypeHeaderValue
        Dim instance As New ContentTypeString(contentType)
        Return instance.MediaType
    End Function


End Class
