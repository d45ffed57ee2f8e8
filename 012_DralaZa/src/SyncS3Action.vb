' Sync target that is an Amazon S3 bucket. Each relative path is prefixed with Target.Path when
' set and used as the object key, and the S3 client for the bucket comes from the engine.
' Existence is checked with a metadata request, reading copies the object stream into memory,
' deletion is a delete request, and uploads are handed to UploadFileToS3Action.
Imports System.IO
Imports Amazon.S3.Model
Imports Crono
Imports ValmeZo
Imports Sydadex.Sql

<SDL("SYNC TO S3")>
<Category("Amazon Web Services")>
Public Class SyncS3Action
    Inherits SyncAction

    Public Property Target As AmazonS3BucketPath

    Public Overrides Sub Invoke(engine As EngineContext)

        If Target Is Nothing Then Throw New CronoException(Language.Literals.DestinationAmazonBucketMustBeSpecified)
        If SourceDirectory Is Nothing Then Throw New CronoException(Language.Literals.FolderToSynchronizeMustBeSpecified)

        MyBase.Invoke(engine)

    End Sub

    Public Overrides Function [Exists](path As String, engine As EngineContext) As Boolean

        Dim MetadataRequest As New GetObjectMetadataRequest

        MetadataRequest.BucketName = Target.Bucket.BucketName
        If Target.Path IsNot Nothing Then path = Target.Path.Combine(path)
        MetadataRequest.Key = path

        ' Any exception from the metadata request, not only a missing key, is reported as False.
        Try
            engine.AmazonS3(Target.Bucket).GetObjectMetadata(MetadataRequest)
            Return True
        Catch ex As Exception
            Return False
        End Try

    End Function

    Public Overrides Function ReadOnTarget(path As String, engine As EngineContext) As String

        Dim request As New GetObjectRequest

        request.BucketName = Target.Bucket.BucketName
        If Target.Path IsNot Nothing Then path = Target.Path.Combine(path)
        request.Key = path
        Dim r As String
        Using response = engine.AmazonS3(Target.Bucket).GetObject(request)
            Using ms As New MemoryStream
                response.ResponseStream.CopyTo(ms)
                r = ms.ReadString
            End Using
        End Using

        Return r

    End Function

    Public Overrides Sub DeleteOnTarget(path As String, engine As EngineContext)

        Dim DeleteRequest As New DeleteObjectRequest With {.BucketName = Target.Bucket.BucketName}

        If Target.Path IsNot Nothing Then path = Target.Path.Combine(path)
        ' Delete and upload convert the key to web slashes, while Exists and ReadOnTarget use the
        ' combined path as given.
        Dim key = path.ToWebSlashes
        DeleteRequest.Key = key

        engine.AmazonS3(Target.Bucket).DeleteObject(DeleteRequest)

    End Sub

    Public Overrides Sub UploadOnTarget(fileInfo As FileInfo, path As String, engine As EngineContext)

        Dim upload As New UploadFileToS3Action With {.File = fileInfo}

        If Target.Path IsNot Nothing Then path = Target.Path.Combine(path)
        upload.Bucket = Target.Bucket
        upload.Path = path.ToWebSlashes
        ' The upload runs as its own action against the same engine, with the bucket and the final
        ' key already set.
        upload.Execute(engine)

    End Sub

End Class
