' Lists the discussions of one GitHub repository as a table, one row per discussion. Each row
' holds the number, ids, category, title, dates, closed state and URL, and the body when
' IncludeBody is set. The repository is built from the owner and name properties, using the token
' from common configuration.
Imports ValmeZo
Imports Sydadex.Sql

<Name("Github$Discussions")>
Public Class GithubDiscussionsSydadexView
    Inherits DataTableCronoView
    Property RepositoryOwner As String
    Property RepositoryName As String
    Property IncludeBody As Boolean = False
    Protected Function GithubToken() As GitHubToken
        Return CType(Config.Common.GitHubToken, GitHubToken)
    End Function
    Protected Function Repository() As GithubRepository
        Return New GithubRepository(RepositoryOwner, RepositoryName, GithubToken())
    End Function
    Public Overrides Function Table(context As ISharedContext) As DataTable
        Dim records As New List(Of Dictionary(Of String, Object))
        For Each discussion In Me.Repository.GetDiscussions
            Dim record As New Dictionary(Of String, Object) From {
                {"Number", discussion.Number},
                {"Id", discussion.Id},
                {"CategoryName", discussion.Category.Name},
                {"CategoryId", discussion.Category.Id},
                {"Title", discussion.Title},
                {"CreationDate", discussion.CreationDate},
                {"UpdatedDate", discussion.UpdatedDate},
                {"IsClosed", discussion.IsClosed},
                {"Url", discussion.Url}
            }
            If Me.IncludeBody Then
                ' The Body entry is added only on request, so records carry it only when
                ' IncludeBody is true.
                record.Add("Body", discussion.Body)
            End If
            records.Add(record)
        Next
        Return records.ToDataTable
    End Function
End Class
