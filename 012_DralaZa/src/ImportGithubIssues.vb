' Engine action that imports a GitHub repository's data. When Database is set, it deploys a
' GitHubDatabase and gets the repository through it. It then refreshes the repository from a
' client built with the token and commits the changes with AcceptChanges.
Imports ValmeZo
Imports Sydadex.Sql

<SDL("IMPORT GITHUB ISSUES")>
<Category("GitHub")>
Public Class ImportGithubIssues
    Inherits EngineAction

    Public Property Token As String
    Public Property Database As IDataSource
    Public Property GithubUsername As String
    Public Property RepositoryName As String

    Protected Overrides Sub Invoke(engine As EngineContext, logger As CronoLogger)
        Dim db As GitHubDatabase = Nothing
        Dim repo As GitHubRepository
        If Database IsNot Nothing Then
            db = New GitHubDatabase(Database)
            ' Deploy runs before GetRepository, so the repository lookup happens against the
            ' deployed database.
            db.Deploy(engine)
            repo = db.GetRepository(GithubUsername, RepositoryName)
        Else
            repo = New GitHubRepository(GithubUsername, RepositoryName)
        End If

        Dim client As New GitHubClient(Token)
        repo.UpdateData(client)

        client.GetLabels(repo)


        db.AcceptChanges()
    End Sub
End Class
