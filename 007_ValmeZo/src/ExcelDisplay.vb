' Declares a display whose Name defaults to a workbook file name.
Imports Sydadex.Sql

<SDL("EXCEL DISPLAY")>
Public Class ExcelDisplay

    Inherits HtmlDisplay

    Public Property Name As String = "Sydadex AI.xlsx"

End Class
