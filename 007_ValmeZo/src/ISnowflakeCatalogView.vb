' Catalog view with excluded items that also lists its table names.
Imports Sydadex.Sql

<SDL("SNOWFLAKE CATALOG VIEW")>
Public Interface ISnowflakeCatalogView
    Inherits ICatalogViewWithExcludedItems

    Property Tables As IEnumerable(Of String)

End Interface
