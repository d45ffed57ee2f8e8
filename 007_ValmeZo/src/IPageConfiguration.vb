' Page setup: paper kind, landscape orientation and the four margins as integers.
Imports Sydadex.Sql

<SDL("PAGE CONFIGURATION")>
Public Interface IPageConfiguration
    Property PaperKind As String
    Property IsLandscape As Boolean
    Property MarginLeft As Integer
    Property MarginRight As Integer
    Property MarginTop As Integer
    Property MarginBottom As Integer
End Interface
