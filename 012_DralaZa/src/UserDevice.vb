Imports ValmeZo.Permisos
Imports Sydadex.Sql
Imports ValmeZo
Imports Sydadex.Sql.ExtensionesDeSqlRowExtensions

Partial Public Class [UserDevice]
    Inherits SqlRowExtensions(Of [UserDevice])

End Class
