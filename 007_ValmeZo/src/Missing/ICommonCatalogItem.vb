Imports Sydadex.Sql

''' <summary>
''' Members read off the classes that implement it.
''' </summary>
Public Interface ICommonCatalogItem
    Property Catalog As ICatalog
    Property Diagram As Sql.IDiagram
    Property Materialize As Boolean
End Interface
