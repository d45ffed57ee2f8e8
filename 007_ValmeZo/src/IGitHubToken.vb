' A GitHub repository location with branch, path and access token, and the token itself with its
' kind, whose text is marked for encrypted serialization.
Imports Sydadex.Sql

Public Interface IGitHubLocation
    Inherits ILocation

    Property RepositoryName As String
    Property RepositoryOwner As String
    Property Branch As String
    Property Path As String
    Property Token As IGitHubToken

End Interface

<SDL("GITHUB TOKEN", SerializationModes.IgnoreSecrets)>
Public Interface IGitHubToken

    <SerializeEncryptedAttrribute()>
    Property Token As String
    Property TokenType As GithubTokenType

End Interface
