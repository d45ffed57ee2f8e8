''' <summary>
''' An entry of the analysis recent-files list: a report, or a job that runs one.
''' </summary>
Public Interface IAnalysisRecentFile
    ReadOnly Property IsJob As Boolean
    ReadOnly Property Image As Common.Images32
End Interface
