''' <summary>
''' Catalog reload hooks and the user catalog text, added to the catalog information already read.
''' </summary>
Public Interface ICatalogLoader
    Inherits IReadedCatalogInfo

    Property UserCatalog As String

    Sub OnReloadStart()

    Sub OnReloadFinished()

    Sub ReadCatalogString()

    Sub PerformLoadTask()

    Sub OnCatalogUpdated()

    Sub OnReloadIfNeededError()

End Interface
