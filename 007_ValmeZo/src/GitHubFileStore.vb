' Turns a configured GitHub location string into a directory location, and gives it an access
' token from credentials looked up by name when a name is set.
Imports System.ComponentModel.DataAnnotations
Imports Sydadex.Sql

<Image(Images16.GitHub, Images32.GitHub)> Public Class GitHubFileStore
    Inherits FileStore
    <Required>
    Public Property Location As String
    Public Property CredentialsName As String

    Public Overrides Function DirectoryLocation(engine As EngineContext) As IDirectoryLocation
        Dim loc = Location.ToDirectoryLocation
        If Not CredentialsName.IsNullOrEmpty Then
            Dim vendorAccess = engine.GetCredentialsByName(CredentialsName)
            ' Only GitHubCredentials pass this check; they are then assigned as IGitHubToken to
            ' the location's Token.
            If TypeOf vendorAccess IsNot GitHubCredentials Then Throw New NotExpectedException(String.Format(Language.Literals.ParameterBetweenQuotesDoesNotSupportCredentialsOfTypeParameterBetweenQuotes, Me.GetType.Name, vendorAccess?.GetType.Name))
            loc.Cast(Of IGitHubLocation).Token = DirectCast(vendorAccess, IGitHubToken)
        End If
        Return loc
    End Function
End Class
