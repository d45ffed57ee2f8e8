Imports Sydadex.Sql

''' <summary>
''' Members read off the classes that implement it.
''' </summary>
Public Interface IReportDefinition
    Inherits IFileDefinition, IWithItems(Of IReportDefinition)
    ReadOnly Property Localizator As String
    ReadOnly Property IsReadOnly As Boolean
End Interface
