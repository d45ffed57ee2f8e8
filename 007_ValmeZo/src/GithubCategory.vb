' Builds a discussion category from JSON, reading each field by its property name in lowercase,
' such as "slug".
Imports Sydadex.Sql

Public Class GithubCategory
	Public Property Id() As String
	Public Property Name() As String
	Public Property Slug() As String
	Public Property Description() As String

	Public Sub New()

	End Sub
	Public Sub New(element As Text.Json.JsonElement)
		Id = element.GetPropertyIfExists(Of String)(NameOf(Id).ToLower)
		Name = element.GetPropertyIfExists(Of String)(NameOf(Name).ToLower)
		Slug = element.GetPropertyIfExists(Of String)(NameOf(Slug).ToLower)
		Description = element.GetPropertyIfExists(Of String)(NameOf(Description).ToLower)

	End Sub
End Class
