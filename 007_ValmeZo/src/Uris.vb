' Central list of the external endpoints the application calls: updates, NuGet, audit, AI, the
' Norteren API and storage, help pages and the GitHub API. Several base addresses can be
' overridden through environment variables. Derived addresses reuse a base property, and shared
' initialisers run in declaration order, so each base must be declared above the properties built
' from it.
Imports System.Runtime.CompilerServices

Public MustInherit Class Uris
	Implements IStatic

	''' <summary>
	''' Base for all update downloads in UpdatesWeb, and for SquirellConfigUrl below.
	''' </summary>
	Public Shared ReadOnly Property UpdateBase As Uri = New Uri("https://updates.sydadex.net/")

	Public Shared ReadOnly Property NugetFeed As Uri = New Uri("https://nuget.sydadex.org/v3/index.json")
	Public Shared ReadOnly Property SquirellConfigUrl As Uri = UpdateBase.CombineUrl("squirrel.yml")

	Public Shared ReadOnly Property AuditService As Uri = New Uri("https://audit.sydadex.net")

	''' <summary>
	''' Built from AuditService, so it must stay declared after it.
	''' </summary>
	Public Shared ReadOnly Property LogAuditService As Uri = AuditService.CombineUrl("tasks/commit")
	''' <summary>
	''' The two-argument If returns the environment value when it is set, and otherwise the default.
	''' </summary>
	Public Shared ReadOnly Property OpenAIUri As Uri = New Uri(If(Environment.GetEnvironmentVariable("OPENAI_API_URL"), "https://api.openai.com/v1"))

	Public Shared ReadOnly Property SydadexAi As Uri = New Uri("https://cronoai.sydadex.org")

	''' <summary>
	''' NORTEREN_API_URL overrides the default, and NorterenSecret is built from this address.
	''' </summary>
	Public Shared ReadOnly Property ApiNorterenUri As Uri = New Uri(If(Environment.GetEnvironmentVariable("NORTEREN_API_URL"), "https://norteren.sydadex-api.com"))

	Public Shared ReadOnly Property Norteren As Uri = New Uri("https://norteren.net")
	''' <summary>
	''' NORTEREN_STORAGE_URL overrides the default, and NorterenContent reuses the same Uri.
	''' </summary>
	Public Shared ReadOnly Property NorterenStorageWorker As Uri = New Uri(If(Environment.GetEnvironmentVariable("NORTEREN_STORAGE_URL"), "https://storage-norteren-net-worker.sydadex-net.workers.dev"))
	''' <summary>Host of the projects' content: owner/project/method/path (the storage worker).</summary>
	Public Shared ReadOnly Property NorterenContent As Uri = NorterenStorageWorker
	''' <summary>Reads a stored secret named by a request header.</summary>
	Public Shared ReadOnly Property NorterenSecret As Uri = ApiNorterenUri.CombineUrl("secret")

	Public Shared ReadOnly Property DevHelpUri As Uri = New Uri("https://dev.sydadex.org")

	Public Shared ReadOnly Property HelpUri As Uri = New Uri("https://sydadex.org")
	Public Shared ReadOnly Property Github As Uri = New Uri("https://github.com")
	Public Shared ReadOnly Property GistApi As Uri = New Uri(If(Environment.GetEnvironmentVariable("GITHUB_API_URL")?.TrimEnd("/"c), "https://api.github.com") & "/gists")

	Public Shared ReadOnly Property RenreVoGithubDocumentation As Uri = New Uri("https://github.com/sydadex-bi/sydadex.org/tree/master/src/sql")

	Protected Sub New()
	End Sub
End Class
