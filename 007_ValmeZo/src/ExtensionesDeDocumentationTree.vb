' Builds HTML documentation for a tree of documentable items and writes it to files.
' GenerateAllDocumentationFiles climbs to the root container, then walks down depth-first, writing
' one file per documented item. Each page is rendered from Markdown. A breadcrumb of ancestor
' names is put at the start of its single div, and a nested list of links to all descendants is
' appended. Parent links come from DocumentationParent and child links from DocumentationItems, so
' both must describe the same tree.
Imports Sydadex.Sql

Public Module ExtensionesDeDocumentationTree
  <System.Runtime.CompilerServices.Extension>
  Public Function DocumentationRootElement(ByVal doc As IDocumentableTreeItem) As IDocumentableTreeItemContainer
    ' Recursion climbs one level per call until an item has no parent. That topmost item must be a
    ' container, or NotImplementedException is thrown.
    Dim parent = doc.DocumentationParent()
    If parent IsNot Nothing Then
      Return DocumentationRootElement(parent)
    ElseIf TypeOf doc Is IDocumentableTreeItemContainer Then
      Return DirectCast(doc, IDocumentableTreeItemContainer)
    Else
      Throw New NotImplementedException()
    End If
  End Function
  <System.Runtime.CompilerServices.Extension>
  Public Sub GenerateAllDocumentationFiles(ByVal doc As IDocumentableTreeItem)
    GenerateDocumentationFiles(DocumentationRootElement(doc))
  End Sub
  <System.Runtime.CompilerServices.Extension>
  Private Sub GenerateDocumentationFiles(ByVal doc As IDocumentableTreeItem)
    ' A Nothing result means the item is not documented. Its file is not written and its whole
    ' subtree is skipped, even documented descendants.
    Dim xmlDoc = GenerateExtendedDocumentationHtml(doc)
    If xmlDoc IsNot Nothing Then
      DocumentationFile(doc).WriteText(xmlDoc.ToString())
      If TypeOf doc Is IDocumentableTreeItemContainer Then
        Dim container As IDocumentableTreeItemContainer = DirectCast(doc, IDocumentableTreeItemContainer)
        For Each subdoc In container.DocumentationItems()
          GenerateDocumentationFiles(subdoc)
        Next
      End If
    End If
  End Sub
  <System.Runtime.CompilerServices.Extension>
  Public Function GenerateExtendedDocumentationHtml(ByVal doc As IDocumentableTreeItem) As XDocument
    ' Returns Nothing for undocumented items. GenerateDocumentationFiles relies on that to prune
    ' the walk.
    Return If(doc.IsDocumented,
                GenerateExtendedDocumentationHtml(doc, ReadDocumentationOrDefault(doc)),
                Nothing)
  End Function
  <System.Runtime.CompilerServices.Extension>
  Public Function GenerateExtendedDocumentationHtml(ByVal doc As IDocumentableTreeItem, ByVal documentation As String) As XDocument
    Dim xmlDoc = documentation.NiceMarkdownTransform()
    ' Single() throws unless the transformed Markdown has exactly one div.
    Dim div = xmlDoc.Root.DescendantsNamed("div").Single()
    div.AddFirst(GenerateBreadcrumb(doc))
    AddDocumentationSubItemsNavigationTreeIfNeededTo(doc, div)
    Return xmlDoc
  End Function
  <System.Runtime.CompilerServices.Extension>
  Public Function GenerateBreadcrumb(ByVal doc As IDocumentableTreeItem) As XElement
    Dim breadcrumb = New XElement("ul")
    breadcrumb.AddAttribute("class", "breadcrumb")
    breadcrumb.AddElement("li", CObj(doc.Name))
    For Each parent In AllParents(doc)
      breadcrumb.AddFirst(GenerateListItem(parent))
    Next
    Return breadcrumb
  End Function
  <System.Runtime.CompilerServices.Extension>
  Public Function DocumentationSubItemsNavigationTree(ByVal doc As IDocumentableTreeItemContainer) As XElement
    ' Returns Nothing instead of an empty ul, so callers add no empty list.
    If doc.DocumentationItems().IsNotNullOrEmpty() Then
      Dim list = New XElement("ul")
      For Each subdoc In doc.DocumentationItems()
        list.Add(GenerateDocumentationListElement(subdoc))
      Next
      Return list
    Else
      Return Nothing
    End If
  End Function
  <System.Runtime.CompilerServices.Extension>
  Public Function GenerateDocumentationListElement(ByVal doc As IDocumentableTreeItem) As XElement
    Dim listElement = doc.GenerateListItem()
    ' Recursion through AddDocumentationSubItemsNavigationTreeIfNeededTo nests a ul under each
    ' container's li, so the list covers every descendant.
    AddDocumentationSubItemsNavigationTreeIfNeededTo(doc, listElement)
    Return listElement
  End Function
  <System.Runtime.CompilerServices.Extension>
  Private Sub AddDocumentationSubItemsNavigationTreeIfNeededTo(ByVal doc As IDocumentableTreeItem, ByVal linksContainer As XElement)
    If TypeOf doc Is IDocumentableTreeItemContainer Then
      Dim tree = DocumentationSubItemsNavigationTree(DirectCast(doc, IDocumentableTreeItemContainer))
      If tree IsNot Nothing Then
        linksContainer.AddElement(tree)
      End If
    End If
  End Sub
  <System.Runtime.CompilerServices.Extension>
  Public Iterator Function AllParents(ByVal doc As IDocumentableTreeItem) As IEnumerable(Of IDocumentableTreeItemContainer)
    ' Yields the nearest parent first and then each ancestor up to the root. A root item yields
    ' nothing.
    Dim parent = doc.DocumentationParent()
    If parent IsNot Nothing Then
      Yield parent
      For Each item In AllParents(parent)
        Yield item
      Next
    End If
  End Function
End Module
