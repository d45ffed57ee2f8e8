Imports Sydadex.Sql

''' <summary>
''' Members read off the classes that implement it.
''' </summary>
Public Interface IReportDefinition
    ReadOnly Property IsReadOnly As Boolean
End Interface
