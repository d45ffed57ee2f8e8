' Adds business item, table, join and diagram counts to the catalog summary; when cat is Nothing
' every count stays Nothing rather than zero.
Imports ValmeZo
Imports Sydadex.Sql

Public Class MetadataDocumentInfo
    Inherits DocumentInfo

    Public Property BusinessItemsCount As Integer?
    Public Property DiagramsCount As Integer?
    Public Property TablesCount As Integer?
    Public Property JoinsCount As Integer?

    Sub New(cat As CommonCatalog, catalogDefinition As ICatalogDefinition)
        MyBase.New(catalogDefinition, cat)
        BusinessItemsCount = cat?.AllBusinessItems.Count
        TablesCount = cat?.Tables.Count
        JoinsCount = cat?.Joins.Count
        DiagramsCount = cat?.Diagrams.Count
    End Sub

End Class
