Imports System.IO
Imports Amazon.S3
Imports Amazon.S3.Model
Imports ValmeZo
Imports Sydadex.Sql

Public Module ExtensionesDeEngineContextAmazon

    ''' <summary>S3 client for a bucket (the bucket's own service when it is not AWS).</summary>
    <Runtime.CompilerServices.Extension>
    Public Function AmazonS3(engine As EngineContext, bucket As AmazonS3Bucket) As AmazonS3Client
        Dim client As New AmazonClient
        If bucket.IsGenericS3Service Then client.UrlService = bucket.UrlService
        Return client.S3.Client
    End Function

    ''' <summary>
    ''' Writes the text (UTF-8) where everybody can read it (the RELEASES index, published JSON): an
    ''' S3 object gets the public-read ACL; any other location is written as it is.
    ''' </summary>
    <Runtime.CompilerServices.Extension>
    Public Sub WritePublicText(location As IFileLocation, text As String)
        Dim bytes = System.Text.Encoding.UTF8.GetBytes(text)
        Dim s3 = TryCast(location, AmazonS3FileLocation)
        If s3 Is Nothing Then
            location.WriteBytes(bytes)
            Return
        End If
        Using stream As New MemoryStream(bytes)
            ExtensionesDeAmazonS3Location.CreateS3Client(s3).WriteObject(s3.BucketName, s3.Key, stream, S3CannedACL.PublicRead)
        End Using
    End Sub

End Module

''' <summary>Uploads a local file to a key of a bucket.</summary>
Public Class UploadFileToS3Action
    Inherits EngineAction

    Public Property File As FileInfo
    Public Property Bucket As AmazonS3Bucket
    ''' <summary>Key of the object; the file's name when none is given.</summary>
    Public Property Path As String

    Public Overrides Sub Invoke(engine As EngineContext)
        Dim key = If(String.IsNullOrEmpty(Path), File.Name, Path.Replace("\"c, "/"c).TrimStart("/"c))
        engine.AmazonS3(Bucket).PutObject(New PutObjectRequest With {.BucketName = Bucket.BucketName, .Key = key, .FilePath = File.FullName})
    End Sub

    Public Overrides ReadOnly Property ShortDescription As String
        Get
            Return $"Upload {File?.Name} to s3://{Bucket?.BucketName}/{Path}"
        End Get
    End Property
End Class

''' <summary>Uploads every file of a local folder (and its subfolders) below a folder of a bucket.</summary>
Public Class UploadDirectoryToS3Action
    Inherits EngineAction

    Public Property Directory As DirectoryInfo
    Public Property Bucket As AmazonS3BucketPath

    Public Overrides Sub Invoke(engine As EngineContext)
        Dim prefix = If(Bucket.Path, "").Replace("\"c, "/"c).Trim("/"c)
        For Each file In Directory.GetFiles("*", SearchOption.AllDirectories)
            Dim relative = IO.Path.GetRelativePath(Directory.FullName, file.FullName).Replace("\"c, "/"c)
            engine.Execute(New UploadFileToS3Action With {.File = file, .Bucket = Bucket.Bucket, .Path = If(prefix = "", relative, $"{prefix}/{relative}")})
        Next
    End Sub

    Public Overrides ReadOnly Property ShortDescription As String
        Get
            Return $"Upload {Directory?.FullName} to s3://{Bucket?.Bucket?.BucketName}/{Bucket?.Path}"
        End Get
    End Property
End Class

''' <summary>A snapshot entry with the entry that matches it in the current snapshot (Nothing when none).</summary>
Public Class af(Of T, TActual)
    Public ReadOnly f As T
    Public ReadOnly actualID As TActual

    Public Sub New(f As T, actualID As TActual)
        Me.f = f
        Me.actualID = actualID
    End Sub
End Class

''' <summary>A current snapshot entry with the entry that matches it in the old snapshot (Nothing when none).</summary>
Public Class ag(Of T, TOld)
    Public ReadOnly f As T
    Public ReadOnly antiguoId As TOld

    Public Sub New(f As T, antiguoId As TOld)
        Me.f = f
        Me.antiguoId = antiguoId
    End Sub
End Class
