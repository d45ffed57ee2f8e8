''' <summary>
''' A Google Cloud Storage bucket named together with its API credentials.
''' </summary>
Public Interface IGoogleCloudStorageBucket

    Property BucketName As String
    Property Credentials As GoogleApisCredentials

End Interface
