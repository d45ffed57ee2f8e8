' Snapshots a directory tree: the DirectoryInfo constructor builds one FileHash for each file in
' it and all its subdirectories, named relative to that directory.
Imports System.IO

<SDL("DIRECTORY CONTENT")>
Public Class DirectoryContent
	Public Property Name As String
	Public Property Description As String
	''' <summary>
	''' Filled in when the object is created.
	''' </summary>
	Public Property CreationDate As Date = Date.Now
	Public Property Files As List(Of FileHash)
	Private ReadOnly Directory As DirectoryInfo

	Public Sub New()
		Me.Files = New List(Of FileHash)
	End Sub
	Public Sub New(ByVal dir As DirectoryInfo)
		Directory = dir
		Files = (From file In dir.GetFiles("*.*", SearchOption.AllDirectories)
						 Select New FileHash(dir, file)).ToList
	End Sub
End Class
