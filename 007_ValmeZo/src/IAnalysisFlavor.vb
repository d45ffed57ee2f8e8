' Assembly-only settings: a location, a read-only flag and local document visibility.
Imports Sydadex.Sql

<SDL("ANALYSIS FLAVOR")>
Friend Interface IAnalysisFlavor

    Property IsReadOnly As Boolean
    Property Location As String
    Property ShowLocalDocuments As Boolean

End Interface
