' Models a folder of the site as a page that holds child pages, and turns it into Docusaurus
' sidebar entries. AllPages walks the tree depth-first, yielding each directory before its
' children, and AllDirectories builds on it. A directory with HasContent links its own document as
' the category's target or first entry.
Imports System.Text.Json.Serialization
Imports Sydadex.Sql

Partial Public Class MonodirectorySiteDirectory

    Inherits MonodirectorySitePage

    <JsonPropertyOrder(10)>
    Public Property Items As List(Of MonodirectorySitePage)

    Public Property HasContent As Boolean

    Public Property IsSidebarRoot As Boolean

    Public ReadOnly Property SidebarId As String
        Get
            ' Only sidebar roots get an id, and it is derived from the sidebar label.
            Return If(IsSidebarRoot, SidebarLabel.NiceUrlName, Nothing)
        End Get
    End Property

    Public Function IsEmpty() As Boolean
        Return Items.IsEmpty AndAlso File Is Nothing
    End Function

    Public Overrides Function DocusaurusSidebarItem() As DocusaurusSidebarItem
        ' Unlisted children are skipped, and each child converts itself, so nested directories
        ' become nested categories.
        Dim result = New DocusaurusSidebarCategory With {
            .label = SidebarLabel,
            .collapsed = True,
            .items = (From item In Items Where Not item.IsUnlisted Let sidebarItem = item.DocusaurusSidebarItem() Select sidebarItem).ToList
        }
        If HasContent Then result.link = New DocusaurusSidebarDocument With {.id = Id}
        Return result
    End Function

    Public Iterator Function SidebarItems() As IEnumerable(Of DocusaurusSidebarItem)
        Dim catItem As DocusaurusSidebarItem = DocusaurusSidebarItem()
        catItem.Cast(Of DocusaurusSidebarCategory).collapsed = False
        ' The directory's own document comes first when it has content, followed by the category's
        ' items rather than the category itself, which removes one level of nesting.
        If HasContent Then Yield New DocusaurusSidebarDocument With {.id = Id}
        For Each item In DocusaurusSidebarItem().Cast(Of DocusaurusSidebarCategory).items
            Yield item
        Next
    End Function

    Public Function AllDirectories() As IEnumerable(Of MonodirectorySiteDirectory)
        Return AllPages.OfType(Of MonodirectorySiteDirectory)
    End Function

    Public Sub TrimInternalSidebars()

        ' Child directories that start their own sidebar are removed before the recursion, so it
        ' only reaches the directories kept here. After that, plain pages that carry a navigation
        ' bar label are removed as well.
        Items.RemoveAll(Function(i) TypeOf i Is MonodirectorySiteDirectory AndAlso i.Cast(Of MonodirectorySiteDirectory).IsSidebarRoot)
        Items.OfType(Of MonodirectorySiteDirectory).ForEach(Sub(i) i.TrimInternalSidebars)

        Items.RemoveAll(Function(i) Not i.Is(Of MonodirectorySiteDirectory)() AndAlso i.NavigationBarLabel IsNot Nothing)

    End Sub

    Public Iterator Function AllPages() As IEnumerable(Of MonodirectorySitePage)
        Yield Me
        For Each item In Items
            If TypeOf item Is MonodirectorySiteDirectory Then
                For Each subItem In CType(item, MonodirectorySiteDirectory).AllPages
                    Yield subItem
                Next
            Else
                Yield item
            End If
        Next
    End Function

End Class
