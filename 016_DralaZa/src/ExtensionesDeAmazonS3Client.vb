' Wraps six asynchronous AmazonS3Client operations as blocking extension methods so synchronous
' code can call S3. Each method starts the SDK task and blocks on Result or Wait. Blocking wraps
' any failure in an AggregateException, so each method catches it and rethrows the exception that
' RelevantException extracts from it.
Imports System.Runtime.CompilerServices
Imports Sydadex.Sql
Imports Amazon.S3
Imports Amazon.S3.Model
Module ExtensionesDeAmazonS3Client
    <Extension>
    Public Function GetObject(client As AmazonS3Client, req As GetObjectRequest) As GetObjectResponse
        Try
            Return client.GetObjectAsync(req).Result
        Catch ex As AggregateException
            Throw ex.RelevantException
        End Try
    End Function
    <Extension>
    Public Function ListObjects(client As AmazonS3Client, req As ListObjectsRequest) As ListObjectsResponse
        Try
            Return client.ListObjectsAsync(req).Result
        Catch ex As AggregateException
            Throw ex.RelevantException
        End Try
    End Function
    <Extension>
    Public Sub PutObject(client As AmazonS3Client, req As PutObjectRequest)
        Try
            client.PutObjectAsync(req).Wait()
        Catch ex As AggregateException
            Throw ex.RelevantException
        End Try
    End Sub
    ''' <summary>
    ''' The metadata response is discarded, so a caller only learns whether the request completed or
    ''' threw.
    ''' </summary>
    <Extension>
    Public Sub GetObjectMetadata(client As AmazonS3Client, req As GetObjectMetadataRequest)
        Try
            client.GetObjectMetadataAsync(req).Wait()
        Catch ex As AggregateException
            Throw ex.RelevantException
        End Try
    End Sub
    <Extension>
    Public Sub DeleteObject(client As AmazonS3Client, req As DeleteObjectRequest)
        Try
            client.DeleteObjectAsync(req).Wait()
        Catch ex As AggregateException
            Throw ex.RelevantException
        End Try
    End Sub
    ''' <summary>
    ''' Like put and delete, the copy result is not returned, so success is known only by the
    ''' absence of an exception.
    ''' </summary>
    <Extension>
    Public Sub CopyObject(client As AmazonS3Client, req As CopyObjectRequest)
        Try
            client.CopyObjectAsync(req).Wait()
        Catch ex As AggregateException
            Throw ex.RelevantException
        End Try
    End Sub
End Module
