' Describes one markdown page of the site, with its values read from the page's file. It is the
' polymorphic base that JSON output tags with a "type" of site, directory or page. When the file
' is missing, only a label taken from the parent folder name and a fixed position are set. UrlPath
' and Is derive a URL from Path and use it for matching.
Imports System.Text.Json.Serialization
Imports Sydadex.Sql

<JsonPolymorphic(TypeDiscriminatorPropertyName:="type")>
<JsonDerivedType(GetType(MonodirectorySite), "site")>
<JsonDerivedType(GetType(MonodirectorySiteDirectory), "directory")>
<JsonDerivedType(GetType(MonodirectorySitePage), "page")>
Public Class MonodirectorySitePage

    <JsonPropertyOrder(-3)>
    Public Property SidebarLabel As String

    Public Property Description As String

    Public Property Path As String

    Public Property Id As String

    Public Property Position As Integer

    Public Property IsUnlisted As Boolean

    Public Property NavigationBarLabel As String

    <JsonIgnore>
    Protected Friend Property File As FileLocation

    <JsonIgnore>
    Public ReadOnly Property RootDirectory As IDirectoryLocation

    Public ReadOnly Parent As MonodirectorySiteDirectory

    Public Sub New(root As IDirectoryLocation, parent As MonodirectorySiteDirectory, file As FileLocation)
        Me.Parent = parent
        _RootDirectory = root
        If file.Exists Then
            SidebarLabel = file.SidebarLabel
            Description = file.YamlValue(Of String)("Description", Nothing).NullIfEmpty
            Position = file.MarkdownPosition
            Me.File = file
            Path = RootDirectory.RelativePath(file)
            ' The id is the page's relative path without the extension, so a file intro.md gives
            ' an id ending in intro.
            Dim idFile As FileLocation = file.ParentDirectory.Combine(file.NameWithoutExtension)
            Id = RootDirectory.RelativePath(idFile)
            IsUnlisted = file.MarkdownUnlisted
            NavigationBarLabel = file.NavigationBarLabel
        Else
            SidebarLabel = file.ParentDirectory.Name
            ' A missing file gets a large fixed position, and Path and Id stay Nothing.
            Position = 9999
            IsUnlisted = False
        End If
    End Sub

    Public Overridable Function DocusaurusSidebarItem() As DocusaurusSidebarItem
        Return New DocusaurusSidebarDocument With {.id = Id}
    End Function

    Public Function JsonSerialized() As String
        ' Serializes through the base type, so the polymorphic attributes apply and write the
        ' "type" discriminator.
        Return Me.Cast(Of MonodirectorySitePage).JsonSerialize
    End Function

    Public Function UrlPath() As String
        If Path Is Nothing Then Return Nothing
        ' README.md pages drop the whole 9-character name, so docs/README.md gives /docs/. Other
        ' pages drop 3 characters, so docs/intro.md gives /docs/intro.
        Dim lenght = If(Path.GetUrlParts.Last = "README.md", "README.md".Length, 3)
        Return "/" & Path.Slice(0, -lenght)
    End Function

    Public Function [Is](pathOrId As String) As Boolean
        pathOrId = pathOrId.TrimStartingSlash
        ' A trailing slash names a folder, so it is matched against that folder's README page.
        If pathOrId.EndsWith("/") Then pathOrId &= "README"
        Return Path.EsEquivalente(pathOrId) OrElse Id.EsEquivalente(pathOrId) OrElse UrlPath.EsEquivalente(pathOrId)
    End Function

End Class
