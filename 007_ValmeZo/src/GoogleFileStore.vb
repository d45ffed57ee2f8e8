' Builds a Google Cloud Storage directory location for the configured bucket, creating the bucket
' object through its interface type and attaching credentials looked up by name.
Imports System.ComponentModel.DataAnnotations
Imports Sydadex.Sql

<Image(Images16.GoogleCloudStorage, Images32.GoogleCloudStorage)> Public Class GoogleFileStore
    Inherits FileStore
    <Required>
    Public Property BucketName As String
    Public Property CredentialsName As String

    Public Overrides Function DirectoryLocation(engine As EngineContext) As IDirectoryLocation
        ' Unlike the Amazon and GitHub stores, there is no check for an empty name: whatever the
        ' lookup returns must be GoogleApisCredentials, or this throws.
        Dim vendorAccess = engine.GetCredentialsByName(CredentialsName)
        If TypeOf vendorAccess IsNot GoogleApisCredentials Then Throw New NotExpectedException(String.Format(Language.Literals.ParameterBetweenQuotesDoesNotSupportCredentialsOfTypeParameterBetweenQuotes, Me.GetType.Name, vendorAccess?.GetType.Name))
        Dim bucket = DirectCast(GetType(IGoogleCloudStorageBucket).Create(Me.BucketName), IGoogleCloudStorageBucket)
        bucket.Credentials = DirectCast(vendorAccess, GoogleApisCredentials)
        Return DirectCast(GetType(IGoogleCloudStorageDirectoryLocation).ConcreteType.InvokeConstructor(New Object() {bucket, String.Empty}.ToArray), IDirectoryLocation)
    End Function

End Class
