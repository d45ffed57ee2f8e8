' Groups report items under one node, passing the dashboard down to its children and exposing them
' as its documentation children.
Imports Sydadex.Sql
Imports ValmeZo
<Image(Images16.Folder)>
Public Class ReportContainer
    Inherits ReportBase
    Implements IReportContainer

    Public Property Items As IEnumerable(Of IReportBase) Implements IReportContainer.Items

    Friend Overrides Sub Initialize(parentDashboard As Dashboard)
        ' Sets this container's own dashboard before passing the same one to its items.
        MyBase.Dashboard = parentDashboard
        Items.Initialize(parentDashboard)
    End Sub

    Public Overrides Function IsDocumented() As Boolean
        ' Counts as documented when it has its own text or when any report from AllReportsBase is
        ' documented.
        Return Documentation.IsNotNullOrEmpty OrElse Me.AllReportsBase.Any(Function(item) item.IsDocumented)
    End Function
    Function DocumentationItems() As IEnumerable(Of IDocumentableTreeItem) Implements IDocumentableTreeItemContainer.DocumentationItems
        Return Items
    End Function
End Class
