Imports ValmeZo
Namespace Global.Sydadex.API.Norteren
''' <summary>
''' Plain data holder for a Norteren project. No property is required or validated, so any field may
''' be left unset.
''' </summary>
Public Class NewHomeProject

#Region " Properties "

    Public Property Code As String

    Public Property ShortName As String

    Public Property NorterenId As String

    Public Property OwnerId As String

    Public Property OwnerShortName As String

    Public Property Owner As String

    Public Property Name As String

    Public Property Description As String

    Public Property TimeZone As String

    ''' <summary>
    ''' The Boolean flags read False when they are not set.
    ''' </summary>
    Public Property IsPrivate As Boolean

    Public Property UserRole As UserRole

    Public Property IsAdmin As Boolean

    Public Property IsOwned As Boolean

    Public Property GitHubOwner As String

    Public Property RepositoryName As String

    Public Property RepositoryLocation As String

    Public Property SydadexAIServer As String

    Public Property SupportUrl As String

    ''' <summary>
    ''' This Token is a string of its own; nothing here ties it to NorterenToken.
    ''' </summary>
    Public Property Token As String

#End Region

End Class
End Namespace
