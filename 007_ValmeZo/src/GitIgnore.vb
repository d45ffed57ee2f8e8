Imports Sydadex.Sql

Public Class GitIgnore

	Public Property Root As IDirectoryLocation

	Public Property Exceptions As List(Of String)

	Public Sub New(root As IDirectoryLocation)

		Me.Root = root

		Dim GiFile = root.Combine(".gitignore").IfExists

		' If .gitignore is missing, GiFile is Nothing and the pattern list starts empty.
		Dim lines = (GiFile?.ReadAllText.Lines).EmptyIfNull().Select(Function(txt) New With {txt, .line = ToWebSlashes(txt.TrimAllWhitespace)})
		' Comments, negations and blank lines are dropped, so a "!" rule never re-includes
		' anything.
		Exceptions = lines _
																.Where(Function(x) Not x.line.StartsWith("#") AndAlso Not x.line.StartsWith("!") AndAlso Not x.line.IsEmpty) _
																.Select(Function(x) x.line).ToList()

		' The trailing slash makes this pattern match only directories named .git.
		Exceptions.Add(".git/")
	End Sub

	Public Function GetFiles() As IEnumerable(Of FileLocation)
		Return GetFiles(Root)
	End Function

	Private Function IsExcluded(fs As FileLocation) As Boolean
		Dim isInRoot = fs.ParentDirectory.IsTheSame(Root)
		Dim isDirectory = False
		Return Exceptions.Any(Function(ignorePattern) IsExcluded(ignorePattern, fs.Name, isDirectory, isInRoot))
	End Function
	Private Function IsExcluded(fs As IDirectoryLocation) As Boolean
		Dim isInRoot = fs.ParentDirectory.IsTheSame(Root)
		Dim isDirectory = True
		Return Exceptions.Any(Function(ignorePattern) IsExcluded(ignorePattern, fs.Name, isDirectory, isInRoot))
	End Function

	Private Function IsExcluded(ignorePattern As String, name As String, isDirectory As Boolean, isInRoot As Boolean)
		' A pattern ending in "/" applies only to directories.
		If isDirectory = False And ignorePattern.EndsWith("/") Then Return False
		' A pattern starting with "/" applies only to entries directly inside Root.
		If isInRoot = False And ignorePattern.StartsWith("/") Then Return False

		' Only the entry's own name is matched, after its surrounding slashes are trimmed.
		If ExtensionesDeString.MatchWildCards(name, ignorePattern.TrimSlashes) Then
			Return True
		End If
		Return False

	End Function

	''' <summary>
	''' Files of a directory are yielded before its subdirectories are entered. An excluded
	''' directory's whole subtree is skipped.
	''' </summary>
	Private Iterator Function GetFiles(dir As IDirectoryLocation) As IEnumerable(Of FileLocation)
		For Each item In dir.GetFilesTopDirectory
			If IsExcluded(item) Then Continue For
			Yield item
		Next
		For Each item In dir.GetDirectories
			If IsExcluded(item) Then Continue For
			For Each file In GetFiles(item)
				Yield file
			Next
		Next

	End Function

End Class
