' Declares a two-value role enum outside the Norteren namespace, and ProjectInfo, a property-only
' description of a project with its owner, repository and follow flags.
Imports ValmeZo
Public Enum UserRole

    User
    Admin

End Enum

Namespace Global.Sydadex.API.Norteren
    Public Class ProjectInfo

        Public Property Id As String
        Public Property Code As String
        Public Property Name As String
        Public Property Description As String

        Public Property TimeZone As String

        Public Property IsPrivate As Boolean
        Public Property Owner As String
        Public Property OwnerId As String
        ''' <summary>
        ''' IsAdmin, IsOwned and IsFollowed are set independently, and nothing here derives them
        ''' from Owner or OwnerId.
        ''' </summary>
        Public Property IsAdmin As Boolean
        Public Property IsOwned As Boolean

        Public Property GithubOwner As String
        Public Property RepositoryName As String
        Public Property RepositoryLocation As String

        Public Property IsFollowed As Boolean

    End Class
End Namespace
