' Contract for a data panel paired with its catalog's name.
Imports Sydadex.Sql

<SDL("DISPLAY PANEL")>
Friend Interface IDisplayPanel

    Property CatalogName As String

    Property Panel As DataPanel

End Interface
