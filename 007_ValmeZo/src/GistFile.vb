''' <summary>
''' Holds one file entry of a gist, filled by LoadInto from the JSON paths named in its attributes.
''' </summary>
Public Class GistFile
	<PathAttribute("filename")>
	Public Property Filename As String
	<PathAttribute("type")>
	Public Property Type As String
	<PathAttribute("language")>
	Public Property Language As String
	<PathAttribute("raw_url")>
	Public Property RawUrl As Uri
	<PathAttribute("size")>
	Public Property Size As Integer
	<PathAttribute("truncate")>
	Public Property Truncate As Boolean
	<PathAttribute("content")>
	Public Property Content As String

	Public Sub New(item As Text.Json.JsonElement)
		ExtensionesDeJsonElement.LoadInto(item, Me)
	End Sub

End Class
