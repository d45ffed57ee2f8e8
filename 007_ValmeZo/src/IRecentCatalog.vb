' Recent-file entry for a catalog, adding the catalog's guid and preferred language.
Imports Sydadex.Sql

<SDL("RECENTLY USED CATALOG")>
<ObsoleteName("RecentCatalog")> 'OBSOLETEEN2015
Public Interface IRecentCatalog
    Inherits IRecentFile
    Property CatalogGuid As String
    Property PreferredLanguage As Languages
End Interface
