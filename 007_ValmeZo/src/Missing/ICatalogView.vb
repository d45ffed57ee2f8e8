Imports Sydadex.Sql

''' <summary>
''' Members read off the classes that implement it.
''' </summary>
Public Interface ICatalogView
    Sub Initialize(cat As ICommonCatalog)
    Sub RemoveDeletedBusinessItems()
End Interface
