' Release metadata for an update: names, publication date, update location, version, release mode,
' expiry date, architecture, and whether to apply it immediately.
Imports Sydadex.Sql

<SDL("SQUIRREL UPDATE INFO")>
Public Interface IUpdateInfo
    Property ReleaseName As String
    Property Name As String
    Property PublicationDate As DateTime
    Property UpdatesLocation As String
    Property Version As Version
    Property ReleaseMode As ReleaseMode
    Property VersionExpirationDate As DateTime
    Property Architecture As Architectures
    Property ImmediateUpdate As Boolean

End Interface
