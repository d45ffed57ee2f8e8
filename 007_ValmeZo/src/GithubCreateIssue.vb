' Holds the repository, token, labels and assignee for creating a GitHub issue, and carries no
' logic.
Imports Sydadex.Sql

<SDL("CREATE ISSUE"), Category("Ejecución"), Obsolete("Esto creo que ya no lo usa nadie.")>
Public Class GithubCreateIssue
    Public Property Owner As String
    Public Property Token As String
    Public Property RepositoryName As String
    Public Property Labels As IEnumerable(Of String)
    Public Property Assignee As String
End Class
