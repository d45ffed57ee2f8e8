''' <summary>
''' Represents one gist read from the gist API. The constructor normalizes the supplied code, builds
''' the API URL from it and fetches the JSON. It fills the attributed properties from the JSON paths
''' named on them, then wraps each entry under "files" in a GistFile. GetFile and IdBase64 work on
''' that loaded state.
''' </summary>
Public Class Gist

	<PathAttribute("url")>
	Public Property Url As Uri

	<PathAttribute("html_url")>
	Public Property HtmlUrl As Uri

	<PathAttribute("id")>
	Public Property Id As String

	<PathAttribute("public")>
	Public Property [Public] As Boolean

	<PathAttribute("created_at")>
	Public Property CreatedAt As Date

	<PathAttribute("updated_at")>
	Public Property UpdatedAt As Date

	<PathAttribute("owner/login")>
	Public Property Owner As String

	<PathAttribute("description")>
	Public Property Description As String

	Public Property Files As New List(Of GistFile)

	Public Sub New(gist As String)
		' Normalize first so both short and 32-character hex codes resolve to the same URL. A
		' malformed code throws here, before any request is made.
		gist = UncodeGistCode(gist)
		Url = ExtensionesDeUri.CombineUrl(Uris.GistApi, gist)
		Dim g = ExtensionesDeUriHttp.HttpGet(Of Text.Json.JsonElement)(Url, Nothing)
		ExtensionesDeJsonElement.LoadInto(g, Me)
		' Each property value under "files" becomes one GistFile, in the order the JSON lists
		' them.
		For Each p In g.GetProperty("files").Properties
			Files.Add(New GistFile(p.Value))
		Next
	End Sub

	Public Function GetFile(fileName As String) As GistFile
		Return Files.FirstOrDefault(Function(f) f.Filename = fileName)
	End Function

	''' <summary>
	''' Any code shorter than 32 characters goes through Base64ToHex. The result must be exactly 32
	''' hex characters, or a SydadexException is thrown, so a 32-character hex id passes through
	''' unchanged.
	''' </summary>
	Public Shared Function UncodeGistCode(code As String) As String

		' URL Segura para uso en URL's
		If code.Length < 32 Then code = Sydadex.Sql.ExtensionesDeString.Base64ToHex(code)

		If Sydadex.Sql.ExtensionesDeString.IsHexNumber(code) AndAlso code.Length = 32 Then
			Return code
		Else
			Throw New Sql.SydadexException(Language.Literals.TheCodeDoesNotHaveTheExpectedFormat)
		End If

	End Function

	''' <summary>
	''' This is the reverse of the shortening accepted by UncodeGistCode.
	''' </summary>
	Public Function IdBase64() As String
		Return Sydadex.Sql.ExtensionesDeString.HexToBase64(Id)
	End Function

	Public ReadOnly Property IsValid() As Boolean
		Get
			Return Not Sydadex.Sql.ExtensionesDeString.IsNullOrEmpty(Id)
		End Get
	End Property

End Class
