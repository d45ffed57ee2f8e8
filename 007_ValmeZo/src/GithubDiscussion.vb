' Maps a discussion JSON element onto properties. It reads lowercase key names and
' first-letter-lowercased date keys, and builds a nested GithubCategory.
Imports Sydadex.Sql

Public Class GithubDiscussion
	Public Property Id() As String
	Public Property Number() As Integer
	Public Property Title() As String
	Public Property Url() As Uri
	Public Property CreationDate() As DateTime
	Public Property UpdatedDate() As DateTime
	Public Property ClosedDate() As Nullable(Of DateTime)
	Public Property Category() As GithubCategory

	Public Property Body() As String
	Public Property BodyHtml() As String
	Public Property BodyText() As String

	''' <summary>
	''' A discussion counts as closed exactly when a closed date was read.
	''' </summary>
	Public ReadOnly Property IsClosed() As Boolean
		Get
			Return ClosedDate.HasValue
		End Get
	End Property

	Public Sub New()

	End Sub

	Public Sub New(element As Text.Json.JsonElement)
		' The text fields use fully lowercased names, so BodyHtml reads the key "bodyhtml".
		Id = element.GetPropertyIfExists(Of String)(NameOf(Id).ToLower)
		Title = element.GetPropertyIfExists(Of String)(NameOf(Title).ToLower)
		Body = element.GetPropertyIfExists(Of String)(NameOf(Body).ToLower)
		BodyHtml = element.GetPropertyIfExists(Of String)(NameOf(BodyHtml).ToLower)
		BodyText = element.GetPropertyIfExists(Of String)(NameOf(BodyText).ToLower)
		' Dates keep their inner capitals, so CreationDate reads the key "creationDate".
		CreationDate = element.GetPropertyIfExists(Of Date)(NameOf(CreationDate).DecapitalizeFirstLetter)
		UpdatedDate = element.GetPropertyIfExists(Of Date)(NameOf(UpdatedDate).DecapitalizeFirstLetter)
		ClosedDate = element.GetPropertyIfExists(Of Nullable(Of Date))(NameOf(ClosedDate).DecapitalizeFirstLetter)
		Url = element.GetPropertyIfExists(Of Uri)(NameOf(Url).ToLower)
		Number = element.GetPropertyIfExists(Of Integer)(NameOf(Number).ToLower)
		' When no category is found, Category stays Nothing. Single throws if the path yields more
		' than one element.
		Dim e = element.JsonPath(NameOf(Category).ToLower).ToList
		If Not e.IsEmpty Then Category = New GithubCategory(e.Single)

	End Sub

End Class
