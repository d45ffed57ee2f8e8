' Assembly-only usage history: the last session, installed versions, the first and last startup
' dates and the startup count.
Imports System.Text.Json.Serialization
Imports Sydadex.Sql

<SDL("HISTORY")>
Friend Interface IHistory

    Property LastSessionGuid As String
    Property InstalledVersions As IEnumerable(Of HistoricVersion)
    Property FirstStartupDate As Date
    Property LastStartupDate As Date
    Property StartupsCount As Integer

End Interface
