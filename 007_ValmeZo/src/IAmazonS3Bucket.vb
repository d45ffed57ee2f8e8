' Identifies an Amazon S3 bucket by its name and region.
Imports Sydadex.Sql

<SDL("AMAZON BUCKET", SerializationModes.IgnoreSecrets)>
Public Interface IAmazonS3Bucket

    Property BucketName As String
    Property Region As String

End Interface
