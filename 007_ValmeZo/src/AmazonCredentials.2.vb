' Loads AWS access keys from a zip archive into two encrypted properties and exposes them as
' fields to the vendor-credentials base. The path and byte-array Unzip overloads each wrap their
' input in a stream and pass it to the stream overload. That overload reads every entry as text
' and picks values by file name, so a later matching entry overwrites an earlier one.
Imports System.IO
Imports System.IO.Compression
Imports System.Text.Json.Serialization
Imports Sydadex.Sql
Public Class AmazonCredentials
    Inherits VendorCredentialsBase

    Public Sub Unzip(zipfile As Stream)

        Dim zip As New ZipArchive(zipfile)
        For Each entry In zip.Entries
            Using stream = entry.Open
                Dim reader As New StreamReader(stream)
                Dim data = reader.ReadToEnd
                ' Matching uses the entry's file name only, so an entry inside a folder still
                ' matches. Entries with other names are read and then ignored.
                Select Case entry.Name
                    Case "credentials.csv"
                        data = data.TrimEnd(CommonConstants.vbCrLf)
                        ' For a CSV file, trailing line breaks are trimmed first. The text after
                        ' the last comma then becomes the key id.
                        AccessKeyId = data.AfterLast(",").Trim
                    Case "ak.txt"
                        AccessKeyId = data.TrimEnd(CommonConstants.vbCrLf)
                    Case "ck.txt"
                        SecretAccessKey = data.TrimEnd(CommonConstants.vbCrLf)
                End Select
            End Using
        Next

    End Sub

    Public Sub Unzip(zipfile As String)
        Using stream = IO.File.OpenRead(zipfile)
            Unzip(stream)
        End Using
    End Sub

    Public Sub Unzip(zipfile As Byte())
        Using stream As New MemoryStream(zipfile)
            Unzip(stream)
        End Using
    End Sub

    Public Overrides Function GetFields() As IEnumerable(Of IField)

        Dim strret As New List(Of IField)
        ' Fields whose selector yields nothing are left out of the returned list.
        strret.AddIfNotNull(FieldSelect(Function(x As AmazonCredentials) x.AccessKeyId))
        strret.AddIfNotNull(FieldSelect(Function(x As AmazonCredentials) x.SecretAccessKey))
        Return strret

    End Function

    <Encrypted>
    Public Property AccessKeyId As String
    <Encrypted>
    Public Property SecretAccessKey As String

    <JsonIgnore>
    <NoSerializeAttribute>
    Public Overrides ReadOnly Property VendorId As String
        Get
            Return "AMAZON"
        End Get
    End Property

End Class
