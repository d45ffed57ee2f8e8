Imports Amazon.S3
Imports Amazon.S3.Model
Imports Sydadex.Sql
Imports Sydadex.Sql.CompilerServices

''' <summary>
''' CronoView que obtiene todos los buckets de S3.
''' </summary>
''' <remarks>El nombre completo de esta CronoView es "aws.s3_buckets".</remarks>
<Name("Aws$s3_buckets")>
Public Class S3BucketsCronoView
    Inherits AwsCronoView(Of S3Bucket)
    Implements CloudCronoView

    ''' <summary>
    ''' Nombre de esta CronoView
    ''' </summary>
    ''' <remarks>Nombre de esta CronoView</remarks>
    Public Const ViewName As String = "aws.s3_buckets"

    ''' <summary>
    ''' Identifier de esta CronoView.
    ''' </summary>
    Public Shared Shadows ReadOnly Identifier As IIdentifier = ViewName.ToIdentifier

    ''' <summary>
    ''' Envía las consultas necesarias y añade las filas a la CronoView.
    ''' </summary>
    Public Overrides Sub FillRows(context As TranspileContext)
        ' Each bucket returned becomes one row, with no extra columns added.
        Dim buckets = Client.S3.ListBuckets
        AddRows(buckets)
    End Sub

    ''' <summary>
    ''' Only the bucket name and creation date are exposed as columns.
    ''' </summary>
    Public Overrides ReadOnly Property PropertyNames As IEnumerable(Of String)
        Get
            Return {"BucketName",
                    "CreationDate"}
        End Get
    End Property

End Class
