' Engine action that updates a set of GitHub repositories tracked in a CronodoroDb, one task per
' repository, and runs the base class's SubActions on Invoke.
Imports ValmeZo
Imports ValmeZo.Language
Imports Sydadex.Sql

Public Class UpdateLocalOctokitRepositories
	Inherits EngineAction

	Private ReadOnly RepositoriesToUpdate As IEnumerable(Of GithubRepository)
	Private ReadOnly Database As CronodoroDb


	Sub New(repositories As IEnumerable(Of GithubRepository), db As CronodoroDb)
		Me.RepositoriesToUpdate = repositories
		Me.Database = db
	End Sub

	Public Overrides Sub Invoke(engine As EngineContext)
		MyBase.SubActions.Execute(engine)
	End Sub

	Public Overrides Function ToString() As String
		Return Literals.UpdateRepositories
	End Function

	Protected Overrides Iterator Function CreateActions() As IEnumerable(Of EngineAction)
		Dim ghToken = Config.Common.GitHubToken
		For Each r In RepositoriesToUpdate.EmptyIfNull
			' Each repository is fetched or registered in the database before its update task is
			' yielded. The update itself runs only when that task executes.
			Dim g As CronodoroRepo = Me.Database.GetOrAddRepo(r)
			Yield New TaskAction(Sub(x) g.Update(True), $"{Literals.Update} {r.FullName}")
		Next
	End Function

End Class
