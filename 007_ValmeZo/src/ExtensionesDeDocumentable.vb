' Generates and opens HTML documentation for IDocumentable items. Business items and catalogs use
' their own routines. Tree items generate all their files, and then this item's file is returned
' only if it is documented. Any other item has its Markdown turned into HTML and written to a file
' named from its Guid and name, in a "Documentation" folder under the temp directory. List items
' and links point at those files, so generated pages can link to each other.
Option Strict On

Imports Sydadex.Sql
Imports System.IO
Imports System.Runtime.CompilerServices
Imports System.Xml.Linq

Public Module ExtensionesDeDocumentable
  <Extension()>
  Public Sub OpenDocumentation(doc As IDocumentable)
    If TypeOf doc Is ICommonBusinessItem Then
      CType(doc, ICommonBusinessItem).OpenItemDocumentation()
    ElseIf TypeOf doc Is ICommonCatalog Then
      CType(doc, ICommonCatalog).OpenCatalogDocumentation()
    Else
      Dim FileInfo = doc.GenerateDocumentationFile
      ' A message box tells the user that the item is not documented when no file was produced or
      ' the file is not on disk at that moment.
      If FileInfo IsNot Nothing AndAlso FileInfo.ExistsNow Then FileInfo.Start() Else UserInteraction.Box($"{doc.Name} no está documentado")
    End If
  End Sub

  <Extension()>
  Public Function GenerateDocumentationFile(doc As IDocumentable) As IO.FileInfo
    If TypeOf doc Is ICommonBusinessItem Then
      Return CType(doc, ICommonBusinessItem).GenerateBusinessItemDocumentationFile
    ElseIf TypeOf doc Is IDocumentableTreeItem Then
      ' Generating the tree writes the files as a side effect; IsDocumented then decides whether
      ' this item's file is returned.
      CType(doc, IDocumentableTreeItem).GenerateAllDocumentationFiles()
      If doc.IsDocumented Then
        Return doc.DocumentationFile
      Else
        Return Nothing
      End If
    Else
      Dim xHtml = doc.GenerateDocumentationHtml()
      If xHtml IsNot Nothing Then
        Dim docFile = doc.DocumentationFile
        ' The HTML is rewritten on every call, replacing any earlier file.
        docFile.WriteText(xHtml.ToString)
        Return docFile
      Else
        Return Nothing
      End If
    End If
  End Function

  <Extension()>
  Public Function GenerateDocumentationHtml(doc As IDocumentable) As XDocument
    If TypeOf doc Is IDocumentableTreeItem Then
      Return CType(doc, IDocumentableTreeItem).GenerateExtendedDocumentationHtml()
    Else
      Dim markDown = doc.ReadDocumentation
      If markDown.IsNotNullOrEmpty Then
        ' The Markdown is transformed with Nothing as the options.
        Return markDown.NiceMarkdownTransform(Nothing)
      Else
        Return Nothing
      End If
    End If
  End Function

  <Extension>
  Public Function DocumentationFile(doc As IDocumentable) As IO.FileInfo
    Return doc.DocumentationDirectory.Combine(doc.DocumentationFileName, FileExtensions.html)
  End Function

  <Extension>
  Public Function DocumentationDirectory(doc As IDocumentable) As IO.DirectoryInfo
    ' Every item shares this one folder, and the folder is created on demand each time it is asked
    ' for.
    Dim directoryInfo = TempDirectory.CombineDirectory("Documentation")
    directoryInfo.CreateIfNotExists
    Return directoryInfo
  End Function

  <Extension>
  Public Function DocumentationFileName(doc As IDocumentable) As String
    ' The Guid prefix keeps items with the same name apart: two items named "Ventas" get different
    ' files, each ending in .html.
    Return $"{doc.Guid}-{doc.Name.NiceUrlName}"
  End Function

  <Extension>
  Public Function DefaultDocumentationTitle(doc As IDocumentable) As String
    Return $"# {doc.Name}"
  End Function

  <Extension>
  Public Function GenerateListItem(doc As IDocumentable) As XElement
    Dim listItem As New XElement("li")
    ' Undocumented items appear as plain text with no link.
    If Not doc.IsDocumented Then
      listItem.Add(doc.Name)
    Else
      listItem.AddElement(doc.GenerateDocumentationLink)
    End If
    Return listItem
  End Function

  <Extension>
  Public Function GenerateDocumentationLink(doc As IDocumentable) As XElement
    Dim docFile = doc.DocumentationFile
    Dim EtAy = New XElement("a", doc.Name)
    ' The href is relative to the documentation directory, and every documentation file sits in
    ' that directory, so links resolve between generated pages.
    EtAy.AddAttribute("href", docFile.RelativePathFrom(doc.DocumentationDirectory))
    Return EtAy
  End Function

  <Extension>
  Public Function ReadDocumentationOrDefault(doc As IDocumentable) As String
    Dim markDown = doc.ReadDocumentation
    If markDown.IsNotNullOrEmpty Then Return markDown
    ' With no Markdown, the fallback is a level-one heading with just the item's name, such as "#
    ' Clientes".
    Return doc.DefaultDocumentationTitle
  End Function
End Module
