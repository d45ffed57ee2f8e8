' Builds a Docusaurus sidebar tree from a directory for JSON serialization, where only the members
' without JsonIgnore are written. Each directory becomes a category whose link is its readme, and
' whose items are its subdirectories and markdown files. A private constructor recurses with the
' original root, so every document id is relative to that root. Files read their ordering and
' visibility from YAML keys.
Imports System.Text.Json.Serialization
Imports Sydadex.Sql

Public Class DocusaurusDirectory
	Implements IDocusaurusSidebarItem

	Public Property type As String = "category"
	Public Property label As String
	Public Property collapsed As Boolean = False
	Public Property link As DocusaurusFile

	<JsonIgnore> Public Property SidebarPosition As Integer Implements IDocusaurusSidebarItem.SidebarPosition
	<JsonIgnore> Public Property NameWithoutExtension As String Implements IDocusaurusSidebarItem.NameWithoutExtension
	<JsonIgnore> Public Property NavigationItem As String Implements IDocusaurusSidebarItem.NavigationItem
	Public Property items As IEnumerable(Of Object)

	''' <summary>
	''' The directory passed in becomes the root for all ids below it.
	''' </summary>
	Public Sub New(dir As IDirectoryLocation)
		Me.New(dir, dir)
	End Sub

	Private Sub New(root As IDirectoryLocation, dir As IDirectoryLocation)
		Dim readmeFile As FileLocation = dir.Readme.IfExists
		NameWithoutExtension = dir.Name

		If readmeFile IsNot Nothing Then
			label = readmeFile.SidebarLabel
			Dim dsrf As New DocusaurusFile(root, readmeFile)
			NavigationItem = dsrf.NavigationItem
			' An unlisted readme still supplies the label and navigation item, but the category
			' gets no link.
			If Not dsrf.IsUnlisted Then link = dsrf
		Else
			label = dir.Name	'Devolvemos el directorio cuando no existe un readme/index.md en el directorio.
		End If

		Dim nivel As IEnumerable(Of IDocusaurusSidebarItem)
		Dim subNiveles As IEnumerable(Of IDocusaurusSidebarItem)

		' The readme and unlisted files are left out here. The rest are ordered by sidebar
		' position, then by name.
		nivel = dir.GetFilesTopDirectory(FileExtensions.md) _
			.Select(Function(f) (f, New DocusaurusFile(root, f))) _
			.Where(Function(a) Not a.Item2.IsUnlisted AndAlso Not a.Item2.IsReadme) _
			.OrderBy(Function(a) a.Item2.SidebarPosition).ThenBy(Function(a) a.f.NameWithoutExtension()) _
			.Select(Function(a) a.Item2.Cast(Of IDocusaurusSidebarItem))

		' A subdirectory is kept only if it has a link or at least one item, so empty branches are
		' pruned from the tree.
		subNiveles = dir.GetDirectories.Select(Function(d) (d, New DocusaurusDirectory(root, d))) _
			.Where(Function(d) d.Item2.link IsNot Nothing OrElse Not d.Item2.items.IsNullOrEmpty) _
			.Select(Function(a) a.Item2.Cast(Of IDocusaurusSidebarItem))

		' Items with a navigation_item value are dropped. The rest sort by position, then README
		' first, because False sorts before True, then by name. For example, README and intro,
		' both at the default of 9999, give README first.
		items = subNiveles.Concat(nivel).Where(Function(item) item.NavigationItem Is Nothing) _
			.OrderBy(Function(item) item.SidebarPosition).ThenBy(Function(item) item.NameWithoutExtension <> "README").ThenBy(Function(item) item.NameWithoutExtension).Select(Function(item) item).ToList
	End Sub

	Public class DocusaurusFile
		Implements IDocusaurusSidebarItem
		Public Property type As String = "doc"
		Public Property id As String
		<JsonIgnore> Public Property IsReadme As Boolean
		<JsonIgnore> Public Property IsUnlisted As Boolean
		<JsonIgnore> Public Property SidebarPosition As Integer Implements IDocusaurusSidebarItem.SidebarPosition
		<JsonIgnore> Public Property NameWithoutExtension As String Implements IDocusaurusSidebarItem.NameWithoutExtension
		<JsonIgnore> Public Property NavigationItem As String Implements IDocusaurusSidebarItem.NavigationItem


		Public Sub New(root As IDirectoryLocation, file As FileLocation)
			' The id is the file's path relative to the root, without the extension.
			Dim fl = file.ParentDirectory.Combine(file.NameWithoutExtension)
			NavigationItem = file.YamlValue(Of String)("navigation_item", Nothing)
			id = root.RelativePath(fl)
			IsReadme = file.IsReadOnly
			IsUnlisted = file.YamlValue(Of Boolean)("unlisted", False)
			' Files without sidebar_position get 9999, which places them after any smaller
			' position.
			SidebarPosition = file.YamlValue(Of Integer)("sidebar_position", 9999)
			NameWithoutExtension = file.NameWithoutExtension
		End Sub
	End Class

	''' <summary>
	''' These members let files and directories be filtered and sorted together in one sequence.
	''' </summary>
	Public Interface IDocusaurusSidebarItem
		<JsonIgnore> Property SidebarPosition As Integer
		<JsonIgnore> Property NameWithoutExtension As String
		<JsonIgnore> Property NavigationItem As String
	End Interface
End Class
