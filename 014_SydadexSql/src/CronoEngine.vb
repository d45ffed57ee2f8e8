' Sets up the CSV read options shared by every engine once, before first use: in-memory caching,
' comma then semicolon delimiters, and ignoring delimiters inside quotes.
Imports Crono.Csv

Partial Public Class CronoEngine
    Private Shared _csvOptions As IReadOptions


    Shared Sub New()
        _csvOptions = New ReadOptions With {
            .CacheMode = CacheMode.memory,
            .Delimiter = ",",
            .SecondDelimiter = ";",
            .SkipDelimitersInsideQuotes = True
        }
    End Sub
End Class
