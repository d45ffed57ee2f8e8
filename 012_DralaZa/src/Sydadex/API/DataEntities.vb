' Plain data classes for a project: its identifiers, code, name, description, time zone, privacy,
' owner, GitHub repository and whether it is owned or followed, with its followers as pairs of
' follower and name.
Imports DralaZa
Namespace Global.Sydadex.API
Public Class ProjectInfo
    Public Property Id As String
    Public Property Code As String
    Public Property Name As String
    Public Property Description As String
    Public Property TimeZone As String
    Public Property IsPrivate As Boolean
    Public Property Owner As String
    Public Property OwnerId As String
    Public Property IsOwned As Boolean
    Public Property GithubOwner As String
    Public Property RepositoryName As String
    Public Property IsFollowed As Boolean
    ''' <summary>
    ''' Typed as IEnumerable, so any sequence type can be assigned; it stays Nothing until it is
    ''' set.
    ''' </summary>
    Public Property Followers As IEnumerable(Of ProjectInfo_Followers)
End Class
Public Class ProjectInfo_Followers
    Public Property Follower As String
    Public Property Name As String
End Class
End Namespace
