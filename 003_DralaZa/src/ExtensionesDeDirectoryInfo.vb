' Extension helpers that wrap a folder as a GitRepository, derive owner/name strings from its path
' or remote URL, and push a directory location to a GitHub target.
Imports ValmeZo
Imports ValmeZo.Language
Imports System.IO
Imports Sydadex.Sql
Public Module ExtensionesDeDirectoryInfo
	<Runtime.CompilerServices.Extension>
	Public Function ToGitRepository(dir As DirectoryInfo, Optional credentials As GitHubCredentials = Nothing) As GitRepository
		Return New GitRepository(dir, credentials)
	End Function

	<Runtime.CompilerServices.Extension>
	Public Function CronodoroRepositoryFullName(dir As DirectoryInfo) As String
		' The parent folder supplies the owner, e.g. a folder hello.git inside octocat gives
		' "octocat/hello".
		Dim user = dir.Parent.Name
		Dim repoName = dir.NameWithoutExtension
		Return $"{user}/{repoName}"
	End Function

	<Runtime.CompilerServices.Extension>
	Public Function RemoteUrl(dir As DirectoryInfo) As Uri
		' Non-Git folders yield Nothing, which RemoteRepositoryFullName passes on.
		If Not dir.IsGitDirectory Then Return Nothing
		Dim repositorio As New GitRepository(dir, Nothing)
		Return repositorio.RemoteUrl
	End Function

	<Runtime.CompilerServices.Extension>
	Public Function RemoteRepositoryFullName(dir As DirectoryInfo) As String
		Dim remoteUrl = dir.RemoteUrl
		If remoteUrl Is Nothing Then Return Nothing
		Return $"{remoteUrl.GetDirectoryName}/{remoteUrl.NameWithoutExtension}"
	End Function

	<Runtime.CompilerServices.Extension>
	Public Sub PushToGithub(source As IDirectoryLocation, target As GitHubDirectoryLocation, commitMessage As String, engine As EngineContext)
		target.Repository.PushDirectory(commitMessage, source, target, engine)
		' The push runs even without an engine; only the log line needs one.
		If engine IsNot Nothing Then
			engine.WriteText($"{Literals.ContentPublishedInGithubRepository}: {target.Localizator}")
		End If
	End Sub

End Module
