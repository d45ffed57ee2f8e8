' Holds repository access settings and a Save method that records a job with its engine context.
Imports Sydadex.Sql

<SDL("GITHUB LOG")>
Public Interface IGithubLog
    Property Token As String
    Property Owner As String
    Property RepositoryName As String
    Property CreateIssue As Boolean
    Sub Save(job As JobAction, engine As EngineContext)
End Interface
