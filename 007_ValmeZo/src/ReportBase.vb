' Provides the shared base for report items: a dashboard link, an identity, and documentation text
' exposed through the documentation interfaces. Subclasses decide how they are initialized and
' when they count as documented.
Imports ValmeZo
Public MustInherit Class ReportBase
    Implements IReportBase

    ''' <summary>
    ''' Subclasses must assign Dashboard here, as ReportContainer does.
    ''' </summary>
    Friend MustOverride Sub Initialize(dashboard As Dashboard)

    Public Overridable Property Dashboard As Dashboard Implements IReportBase.Dashboard

    Public Property [Guid] As String Implements IReportBase.Guid
    Public Overridable Property Name As String Implements IReportBase.Name

    ''' <summary>
    ''' Description of what is this report view
    ''' </summary>
    Public Property Documentation As String
    Function ReadDocumentation() As String Implements IDocumentable.ReadDocumentation
        Return Documentation
    End Function
    Sub WriteDocumentation(text As String) Implements IDocumentable.WriteDocumentation
        Documentation = text
    End Sub
    Function DocumentationParent() As IDocumentableTreeItemContainer Implements IDocumentableTreeItem.DocumentationParent
        ' Looks up this item's parent through Dashboard, so Dashboard must be assigned before this
        ' is called.
        Return Dashboard.FindParentOf(Me)
    End Function
    Public MustOverride Function IsDocumented() As Boolean Implements IDocumentable.IsDocumented
End Class
