' One link test run: start and end dates, a read-only duration and link count, and a dictionary of
' per-link results.
Imports Sydadex.Sql

<SDL("TEST LINKS")>
Public Interface ITestLinksInfo
    Property StartDate As Date
    Property EndDate As Date
    ReadOnly Property Duration As Integer
    ReadOnly Property LinksCount As Integer

    <DontSerializeInOneLine>
    Property LinksResult As Sql.Dictionary
End Interface
