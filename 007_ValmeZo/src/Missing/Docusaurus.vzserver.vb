Imports System.Runtime.CompilerServices

' The Docusaurus front matter of a markdown page (its YAML header), as the documentation site reads it.
Partial Public Module ExtensionesDeFileLocation

    ''' <summary>
    ''' sidebar_label, else the file's name without extension.
    ''' </summary>
    <Extension>
    Public Function SidebarLabel(file As FileLocation) As String
        Return file.YamlValue(Of String)("sidebar_label", Nothing).NullIfEmpty.IfIsNull(file.NameWithoutExtension)
    End Function

    ''' <summary>
    ''' sidebar_position; a page without one sorts last (9999).
    ''' </summary>
    <Extension>
    Public Function MarkdownPosition(file As FileLocation) As Integer
        Return file.YamlValue(Of Integer)("sidebar_position", 9999)
    End Function

    <Extension>
    Public Function MarkdownUnlisted(file As FileLocation) As Boolean
        Return file.YamlValue(Of Boolean)("unlisted", False)
    End Function

    ''' <summary>
    ''' navigation_item: the label of the navigation bar entry the page (or folder) gets; Nothing for none.
    ''' </summary>
    <Extension>
    Public Function NavigationBarLabel(file As FileLocation) As String
        Return file.YamlValue(Of String)("navigation_item", Nothing).NullIfEmpty
    End Function

End Module

Partial Public Class MonodirectorySiteDirectory

    ''' <summary>
    ''' A folder of the site: its README is its own page; its markdown files and subfolders are its
    ''' items, by position and then by label. A folder with a navigation bar entry gets its own sidebar.
    ''' </summary>
    Public Sub New(root As IDirectoryLocation, parent As MonodirectorySiteDirectory, dir As IDirectoryLocation)
        MyBase.New(root, parent, dir.Readme)
        Me.HasContent = Me.File IsNot Nothing
        Me.IsSidebarRoot = Me.NavigationBarLabel IsNot Nothing
        Dim folders = dir.GetDirectories.Select(Function(d) CType(New MonodirectorySiteDirectory(root, Me, d), MonodirectorySitePage))
        Dim pages = dir.GetFilesTopDirectory(FileExtensions.md).Where(Function(f) Not f.IsReadme).Select(Function(f) New MonodirectorySitePage(root, Me, f))
        Me.Items = folders.Concat(pages).OrderBy(Function(p) p.Position).ThenBy(Function(p) p.SidebarLabel).ToList
    End Sub

End Class
