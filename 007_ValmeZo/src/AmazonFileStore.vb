' Turns a configured Amazon S3 location string into a directory location, and attaches credentials
' looked up by name when a credentials name is set.
Imports System.ComponentModel.DataAnnotations
Imports Sydadex.Sql

<Image(Images16.AmazonS3, Images32.AmazonS3)> Public Class AmazonFileStore
    Inherits FileStore

    <Required>
    Public Property Location As String
    Public Property CredentialsName As String

    Public Overrides Function DirectoryLocation(engine As EngineContext) As IDirectoryLocation
        Dim loc = Location.ToDirectoryLocation
        If Not CredentialsName.IsNullOrEmpty Then
            Dim vendorAccess = engine.GetCredentialsByName(CredentialsName)
            ' A name that resolves to Nothing, or to any other credential type, throws an error
            ' naming this store type and the type that was found.
            If TypeOf vendorAccess IsNot AmazonCredentials Then Throw New NotExpectedException(String.Format(Language.Literals.ParameterBetweenQuotesDoesNotSupportCredentialsOfTypeParameterBetweenQuotes, Me.GetType.Name, vendorAccess?.GetType.Name))
            loc.Cast(Of IUseAmazonCredentials).Credentials = DirectCast(vendorAccess, AmazonCredentials)
        End If
        Return loc
    End Function

End Class
