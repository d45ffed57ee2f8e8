''' <summary>
''' Pairs a catalog object with a string form of that catalog.
''' </summary>
Public Interface IReadedCatalogInfo
    Property Catalog As ICommonCatalog
    Property CatalogString As String
End Interface
