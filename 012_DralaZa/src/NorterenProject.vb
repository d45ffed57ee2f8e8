' Project settings that name a repository by owner and name and carry a list of job events.
Imports ValmeZo
Imports Sydadex.Sql

<SDL("NORTEREN PROJECT")>
Public Class NorterenProject
    Property Name As String
    Property Owner As String
    Property RepositoryName As String

    Property Events As New List(Of JobEvent)
End Class
