Imports Sydadex.API
Imports ValmeZo
Imports Sydadex.Sql
Imports Microsoft.AspNetCore.Http

Partial Public Class HeatMap

End Class
