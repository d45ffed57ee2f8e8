''' <summary>
''' Contracts for items with readable and writable documentation text, arranged as a tree: each item
''' names its parent container, and containers enumerate their child items.
''' </summary>
Public Interface IDocumentable
    Function IsDocumented() As Boolean
    Function ReadDocumentation() As String
    Sub WriteDocumentation(text As String)
End Interface

Public Interface IDocumentableTreeItem
    Inherits IDocumentable
    Function DocumentationParent() As IDocumentableTreeItemContainer
End Interface

Public Interface IDocumentableTreeItemContainer
    Inherits IDocumentableTreeItem

    Function DocumentationItems() As IEnumerable(Of IDocumentableTreeItem)
End Interface
