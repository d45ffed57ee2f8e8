''' <summary>
''' An entry of the analysis recent-files list: a report, or a job that runs one. Its SDL name is what the settings file
''' stores each entry under (as IRecentCatalog's for the recent catalogs): without one the entries were written as NULL.
''' </summary>
<Sql.SDL("ANALYSIS RECENT FILE")>
Public Interface IAnalysisRecentFile
    Inherits Common.IRecentFile
    ReadOnly Property IsJob As Boolean
    ReadOnly Property Image As Common.Images32
End Interface
