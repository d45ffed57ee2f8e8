' Save request for an analysis report, giving path, name and the report as a string.
Imports Sydadex.Sql

<SDL("SAVE ANALYSIS REPORT")>
Public Interface ISaveAnalysisReport
    Property Path As String
    Property Name As String
    Property Report As String
End Interface
