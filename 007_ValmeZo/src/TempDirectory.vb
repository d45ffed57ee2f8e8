' Gives static access to files and folders under the shared temp directory, so callers do not
' handle the path themselves. Almost every member forwards to the extension method of the same
' name on the cached directory. MyTestEmptyDirectory builds a fresh, empty folder for each calling
' member under a MyTest subfolder.
Imports System.IO
Imports System.Runtime.CompilerServices
Imports Sydadex.Sql

Public MustInherit Class TempDirectory
	Implements IStatic

	''' <summary>
	''' Read once when the class is initialised, and used by every helper except
	''' MyTestEmptyDirectory.
	''' </summary>
	Private Shared ReadOnly _Directory As DirectoryInfo = SydadexDirectories.TempDirectory

	Protected Sub New()
	End Sub

#Region "Propiedads"

	Private Shared ReadOnly Property Directory As DirectoryInfo
		Get
			Return _Directory
		End Get
	End Property
#End Region

	''' <summary>
	''' CallerMemberName fills name with the calling method's name, so each test gets its own
	''' folder. The folder is deleted and recreated, so it is always empty when returned.
	''' </summary>
	Public Shared Function MyTestEmptyDirectory(<CallerMemberName> Optional ByVal name As String = Nothing) As DirectoryInfo
		Dim result = SydadexDirectories.TempDirectory.CombineDirectory("MyTest").CombineExistingDirectory(name)
		result.DeleteIfExists
		result.Create
		Return result
	End Function

	Public Shared Function GetTempTxtFile() As FileInfo
		Return GetTempFile("*.txt")
	End Function

	Public Shared Function GetTempTxtFileWithContent(ByVal content As String) As FileInfo
		Dim result = GetTempTxtFile()
		' The file is created and written before it is returned, so callers receive a file that
		' already holds the content.
		result.WriteText(content)
		Return result
	End Function

	Public Shared Function GetTempFile(ByVal extension As String) As FileInfo
		' Accepts "*.txt", ".txt" or "txt". For example, "*.txt" loses "*" to become ".txt", then
		' loses "." to become "txt".
		extension = extension.TrimStart("*"c).TrimStart("."c)
		Return Directory.GetTempFile(extension)
	End Function

	Public Shared Function GetTempFile(ByVal extension As FileExtensions) As FileInfo
		' The enum member's name is used as the extension text.
		Return GetTempFile(extension.ToString)
	End Function

	Public Shared Function CombineDirectory(ByVal name As String) As DirectoryInfo
		Return Directory.CombineDirectory(name)
	End Function

	Public Shared Function CombineExistingDirectory(ByVal name As String) As DirectoryInfo
		Return Directory.CombineExistingDirectory(name)
	End Function

	Public Shared Function Combine(ByVal name As String) As FileInfo
		Return Directory.Combine(name)
	End Function

	Public Shared Function Combine(ByVal name As String, ByVal extension As FileExtensions) As FileInfo
		Return Directory.Combine(name, extension)
	End Function

	Public Shared Function CreateTempDirectory() As DirectoryInfo
		Return Directory.CreateTempDirectory()
	End Function
End Class
