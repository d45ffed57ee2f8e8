' Builds the root of a site tree and defines the Docusaurus sidebar item shapes the tree is turned
' into. The site is itself a directory with no parent, and its root and starting directory are the
' same unless both are given. Sidebar roots are found by scanning every directory in the tree, the
' site itself included.
Imports System.Text.Json.Serialization
Imports Sydadex.Sql

Public Class DocusaurusSidebarCategory

    Inherits DocusaurusSidebarItem

    Public Property label As String

    Public Property collapsed As Boolean = True

    Public Property link As DocusaurusSidebarItem

    Public Property items As IEnumerable(Of DocusaurusSidebarItem)

End Class

Public Class DocusaurusSidebarDocument

    Inherits DocusaurusSidebarItem

    Public Property id As String

End Class

Public Class DocusaurusSidebarCard

    Inherits DocusaurusSidebarItem

    Public Property label As String

    Public Property href As String

    Public Property description As String

    Public Sub New(page As MonodirectorySitePage)
        ' A non-breaking space keeps the card description from being empty when the page has no
        ' description of its own.
        description = ChrW(&HA0)
        href = page.UrlPath
        label = page.SidebarLabel
        If Not page.Description.IsNullOrEmpty Then description = page.Description
    End Sub

End Class

Public Class MonodirectorySite

    Inherits MonodirectorySiteDirectory

    <JsonPropertyOrder(-10)>
    Public Property Title As String

    Public Sub New(root As IDirectoryLocation)
        Me.New(root, root)
    End Sub

    Public Sub New(root As IDirectoryLocation, dir As IDirectoryLocation)
        MyBase.New(root, Nothing, dir)
        Position = 0
        ' Prefers the navigation bar label and falls back to the sidebar label when none was read.
        Title = NavigationBarLabel _
            .IfIsNull(SidebarLabel)
    End Sub

    Public Function SidebarRoots() As List(Of MonodirectorySiteDirectory)
        Return AllDirectories.Where(Function(d) d.IsSidebarRoot).ToList
    End Function

End Class
