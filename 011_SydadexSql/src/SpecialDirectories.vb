' Six folder locations with values 0 to 5, each with a short lowercase Description, such as temp
' for Temp.
Imports System.ComponentModel

Public Enum SpecialDirectories

	<Description("documents")>
	MyDocuments

	<Description("temp")>
	Temp

	<Description("desktop")>
	Desktop

	<Description("appdata")>
	AppData

	<Description("local")>
	LocalData

	<Description("dropbox")>
	Dropbox

End Enum
